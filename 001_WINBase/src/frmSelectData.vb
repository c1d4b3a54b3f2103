Imports SBPDAL
''' <summary>
''' Lookup window of the clear forms: lists the records of the key's kind ("BegCustomerID",
''' "EndSupplierID", "SalesManID", ...) below the calling box, starts on OriDataID and returns the
''' chosen ID in DataID.
''' </summary>
Public Class frmSelectData

    Private mstrKind As String
    Private mstrOriDataID As String = ""
    Private mstrDataID As String = ""

    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal strKey As String)
        MyBase.New()
        InitializeComponent()
        Me.Location = New Point(x, y)
        ' The begin and end boxes of one kind share its list.
        If strKey.StartsWith("Beg") OrElse strKey.StartsWith("End") Then strKey = strKey.Substring(3)
        mstrKind = strKey
    End Sub

    Public WriteOnly Property SetParentForm() As Form
        Set(ByVal Value As Form)
            Me.Owner = Value
        End Set
    End Property

    Public WriteOnly Property OriDataID() As String
        Set(ByVal Value As String)
            mstrOriDataID = Value
        End Set
    End Property

    Public ReadOnly Property DataID() As String
        Get
            Return mstrDataID
        End Get
    End Property

    Private Sub frmSelectData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim tb As DataTable = (New SelectData).CreateDataSet(mstrKind).Tables(0)
        Dim col As DataColumn
        Dim dr As DataRow
        For Each col In tb.Columns
            lvData.Columns.Add(col.ColumnName, 120, HorizontalAlignment.Left)
        Next
        For Each dr In tb.Rows
            Dim item As New ListViewItem(dr(0).ToString.Trim)
            For Each col In tb.Columns
                If col.Ordinal > 0 Then item.SubItems.Add(dr(col).ToString)
            Next
            lvData.Items.Add(item)
            If item.Text = mstrOriDataID.Trim Then
                item.Selected = True
                item.EnsureVisible()
            End If
        Next
    End Sub

    Private Sub lvData_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvData.DoubleClick
        bnOK.PerformClick()
    End Sub

    Private Sub bnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnOK.Click
        If lvData.SelectedItems.Count > 0 Then mstrDataID = lvData.SelectedItems(0).Text
    End Sub
End Class
