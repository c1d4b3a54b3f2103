''' <summary>
''' Buttons are Protected WithEvents, so derived controls handle their clicks.
''' </summary>
Public Class ucToolbar
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        '此為設計工具所需的呼叫。
        InitializeComponent()

        '在 InitializeComponent() 呼叫之後加入任何初始設定。

    End Sub 'New

End Class 'ucToolbar
