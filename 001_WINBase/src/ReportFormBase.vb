' Gives derived report forms read-only access to company details stored in one SetParameter
' object, plus a report folder under the application startup directory. A private helper returns
' the report company name only when a registration check on SY150 succeeds.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Windows.Forms
Imports CrystalDecisions
Imports SBPDAL
Imports System.Drawing.Printing
Public Class ReportFormBase

    Public Sub New()
        MyBase.New()

        '這個呼叫是 Windows Form 設計工具所必須的。
        InitializeComponent()

        '在 InitializeComponent() 呼叫之後加入任何初始設定
    End Sub

    ''' <summary>
    ''' Each form instance creates its own SetParameter, and every Get property below reads from it.
    ''' </summary>
    Private objSetParame As SetParameter = New SetParameter
    ''' <summary>
    ''' The path is computed once, at field initialization. Its trailing backslash lets a report
    ''' file name be appended directly.
    ''' </summary>
    Private mstrReportPath As String = Application.StartupPath + "\Source\"
    Private Sub ReportFormBase_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

    End Sub

    Protected ReadOnly Property GetReportPath() As String
        Get
            Return mstrReportPath '設定報表的標準路徑
        End Get
    End Property

    Private Function MyName() As String
        'True 就顯示製作公司和版權訊息
        'False 就不要顯示
        If (New SY150).CheckRegisterCode Then
            Return objSetParame.ReportCompanyName
        Else
            Return ""
        End If
    End Function


    ''' <summary>
    ''' These properties pass values through from objSetParame without caching them, so each read
    ''' returns the object's current value.
    ''' </summary>
    Protected ReadOnly Property GetCompanyName() As String
        Get
            Return objSetParame.CompanyName
        End Get
    End Property

    Protected ReadOnly Property GetAddress() As String
        Get
            Return objSetParame.Address
        End Get
    End Property

    Protected ReadOnly Property GetTel() As String
        Get
            Return objSetParame.Tel
        End Get
    End Property

    Protected ReadOnly Property GetFax() As String
        Get
            Return objSetParame.Fax
        End Get
    End Property

End Class
