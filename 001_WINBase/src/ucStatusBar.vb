''' <summary>
''' A Windows Forms user control whose constructor only runs the designer's InitializeComponent
''' setup.
''' </summary>
Public Class ucStatusBar
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        '此為設計工具所需的呼叫。
        InitializeComponent()

        '在 InitializeComponent() 呼叫之後加入任何初始設定。

    End Sub

End Class
