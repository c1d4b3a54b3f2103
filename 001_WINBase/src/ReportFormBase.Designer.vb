Partial Public Class ReportFormBase
    Inherits FormBase

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' 為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    Public WithEvents CRV As CrystalDecisions.Windows.Forms.CrystalReportViewer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CRV = New CrystalDecisions.Windows.Forms.CrystalReportViewer()
        Me.SuspendLayout()
        '
        'CRV
        '
        Me.CRV.ActiveViewIndex = -1
        Me.CRV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CRV.Font = New System.Drawing.Font("新細明體", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(136, Byte))
        Me.CRV.Location = New System.Drawing.Point(0, 0)
        Me.CRV.Name = "CRV"
        Me.CRV.ReportSource = Nothing
        Me.CRV.Size = New System.Drawing.Size(511, 323)
        Me.CRV.TabIndex = 0
        '
        'ReportFormBase
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.ClientSize = New System.Drawing.Size(511, 323)
        Me.Controls.Add(Me.CRV)
        Me.Name = "ReportFormBase"
        Me.Text = "ReportFormBase"
        Me.ResumeLayout(False)

    End Sub

End Class
