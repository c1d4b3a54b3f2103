' A collapsible title panel that shows or hides a TreeView beneath it. The panel has two heights:
' COLLHEIGHT when collapsed and ExpandHeight when open. Clicking the title strip or PictureBox2
' flips IsShowTreeView and switches between those heights. The title strip is painted by hand:
' DrawBgColor draws the bar and then the title text on every Paint, and again on mouse move and
' leave. Properties set before the Load event decide the starting height and the TreeView's size.
Imports System.Drawing.Drawing2D

Partial Public Class ucTreeView

    Public Sub New()
        MyBase.New()

        '此為 Windows 窗體設計工具所需的呼叫。
        InitializeComponent()

        '在 InitializeComponent() 呼叫之後加入任何初始化
    End Sub

    ''' <summary>
    ''' Height of the collapsed control and the Top of TreeView1, so the tree always starts just
    ''' under the title strip.
    ''' </summary>
    Private Const COLLHEIGHT As Integer = 30

    Private _expandHeight As Integer = 120 '展開高度

    Public Sub New(ByVal newName As String, ByVal newItemText As String, ByVal newNode As TreeNode())

        '此为 Windows 窗体设计工具所需调用。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化
        ExpandHeight = COLLHEIGHT + newNode.Length * TreeView1.ItemHeight + 10
        Me.Dock = DockStyle.Top
        ' Controls built this way start collapsed. Load reads this flag to pick the first height.
        IsShowTreeView = False
        ItemText = newItemText
        Name = newName
        SetTreeNode(newNode)
    End Sub

    Private _isShowTreeView As Boolean = True '是否顯示TREEVIEW
    Private _itemText As String '面板标题文字
    Private _itemFontSize As Integer = 9 '字体大小

    ''' <summary>
    ''' Forwards the TreeView's double-click, so sender is TreeView1, not this control.
    ''' </summary>
    Public Event NodeDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick
        RaiseEvent NodeDoubleClick(sender, e)
    End Sub


    ''' <summary>
    ''' 設置或返回展開時的高度
    ''' </summary>
    Public Property ExpandHeight() As Integer
        Get
            Return _expandHeight
        End Get
        Set(ByVal Value As Integer)
            _expandHeight = Value
        End Set
    End Property
    ''' <summary>
    ''' 設置或返回顯示標題文字
    ''' </summary>
    Public Property ItemText() As String
        Get
            Return _itemText
        End Get
        Set(ByVal Value As String)
            _itemText = Value
        End Set
    End Property
    ''' <summary>
    ''' 設置或返回是否顯示輔面板;bool
    ''' </summary>
    Public Property IsShowTreeView() As Boolean
        Get
            Return _isShowTreeView
        End Get
        Set(ByVal Value As Boolean)
            _isShowTreeView = Value
        End Set
    End Property
    ''' <summary>
    ''' 設置或返回輔面板樹型結構字體大小值;int
    ''' </summary>
    Public Property ItemFontSize() As Integer
        Get '獲取
            Return _itemFontSize
        End Get
        Set(ByVal Value As Integer)
            _itemFontSize = Value
        End Set
    End Property
    ''' <summary>
    ''' Appends to any existing nodes without clearing them. An empty array adds nothing.
    ''' </summary>
    Public Sub SetTreeNode(ByVal newNodes() As TreeNode)
        '繪置樹狀結構;arry[]
        Dim i As Integer
        For i = 0 To newNodes.Length - 1
            TreeView1.Nodes.Add(newNodes(i))
        Next
    End Sub
    ''' <summary>
    ''' Each call reverses the previous state. PictureBoxF and PictureBoxT only serve as image
    ''' sources for the indicator in PictureBox2.
    ''' </summary>
    Private Sub ActiveTreeView()
        '顯示輔面板
        _isShowTreeView = Not _isShowTreeView
        TreeView1.Visible = _isShowTreeView
        If _isShowTreeView Then
            Me.Height = _expandHeight
            PictureBox2.BackgroundImage = PictureBoxF.BackgroundImage
        Else
            Me.Height = COLLHEIGHT
            PictureBox2.BackgroundImage = PictureBoxT.BackgroundImage
        End If
    End Sub
    Public Sub DrawBgColor(ByVal isHighlight As Boolean)
        '設置背景色
        Dim PenWidth As Integer = 28
        Dim Pen1 As Pen
        Dim LineS As New Point(0, CInt(PenWidth / 2 + 1))
        Dim LineE As New Point(Me.Width, CInt(PenWidth / 2 + 1))
        If Not isHighlight Then
            Dim Color1 As Color = Color.FromArgb(210, 212, 213)
            Dim Color2 As Color = Color.FromArgb(244, 241, 240)
            ' The gradient runs left to right across the full control width. The brush can be
            ' disposed here because the Pen has already been created from it.
            Using LB1 As New LinearGradientBrush(LineS, LineE, Color1, Color2)
                Pen1 = New Pen(LB1)
            End Using
        Else
            Dim Color3 As Color = Color.FromArgb(202, 202, 203)
            Pen1 = New Pen(Color3)
        End If
        Pen1.Width = PenWidth
        ' Drawing through CreateGraphics is not kept, so the bar must be redrawn on each Paint.
        Using g As Graphics = Panel1.CreateGraphics
            g.DrawLine(Pen1, LineS, LineE)
        End Using
        Pen1.Dispose()
        ' The title is always drawn in the normal colour, whatever isHighlight is.
        DrawString(False)
    End Sub
    Private Sub DrawString(ByVal isHighlight As Boolean)
        '設置文字標題
        Dim FontSize As Integer = 22
        Dim Font1 As New Font("Microsoft Sans Serif", ItemFontSize, FontStyle.Regular, GraphicsUnit.Point)
        Dim textColor As Color
        If Not isHighlight Then
            textColor = Color.FromArgb(0, 0, 0)
        Else
            textColor = Color.FromArgb(202, 202, 203)
        End If
        Using g As Graphics = Panel1.CreateGraphics, textBrush As New SolidBrush(textColor)
            ' With the default font size of 9, the text starts at x = 28 and y = (22 - 9) / 2 =
            ' 6.5.
            g.DrawString(_itemText, Font1, textBrush, 28, (FontSize - ItemFontSize) / 2)
        End Using
        Font1.Dispose()
    End Sub
    Private Sub ucTreeView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not _isShowTreeView Then
            Me.Height = COLLHEIGHT
        Else
            Me.Height = _expandHeight
        End If

        Panel1.Height = 28
        TreeView1.Top = COLLHEIGHT
        TreeView1.Left = 0
        ' TreeView1 gets its size only here. Changing ExpandHeight after Load resizes the control
        ' when it expands, but not the tree.
        TreeView1.Height = _expandHeight - COLLHEIGHT - 2
        TreeView1.Visible = _isShowTreeView

    End Sub

    Private Sub ucTreeView_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        '設置背景色
        DrawBgColor(False)
    End Sub

    ''' <summary>
    ''' This handler redraws on every mouse move over the title or the icon.
    ''' </summary>
    Private Sub Panel1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseMove, PictureBox2.MouseMove
        '高亮顯示
        DrawBgColor(True)
    End Sub

    ''' <summary>
    ''' Restores the gradient when the mouse leaves, which undoes the flat highlight drawn on move.
    ''' </summary>
    Private Sub Panel1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.MouseLeave, PictureBox2.MouseLeave
        '還原
        DrawBgColor(False)
    End Sub

    Private Sub Panel1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.Click
        '單擊面板标题
        ActiveTreeView()
    End Sub

    Private Sub PictureBox2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.Click
        '單擊面板标题
        ActiveTreeView()
    End Sub

End Class
