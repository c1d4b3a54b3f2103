''' <summary>
''' WINBase's SingleFormBase through the example customer form: load, move, add with the
''' "add another?" question, edit by typing, the unsaved-changes question, delete, and the
''' unregistered limit on adding.
''' </summary>
Public Class RecordFormTests
    ''' <summary>Focus moves to the button first, as a mouse click moves it, so the box typed in is left.</summary>
    Private Shared Sub Click(ByVal f As Form, ByVal name As String)
        Dim b As Button = CType(f.Controls.Find(name, True)(0), Button)
        b.Focus()
        ' Pumping after the focus change lets the left box's handling finish before the button's
        ' own handler runs.
        UI.Pump()
        b.PerformClick()
        UI.Pump()
    End Sub

    ''' <summary>
    ''' Unlike Click, focus is not moved first, so the box being edited is not left before the
    ''' navigation runs.
    ''' </summary>
    Private Shared Sub Move(ByVal f As Form, ByVal name As String)
        CType(f.Controls.Find(name, True)(0), Button).PerformClick()
        UI.Pump()
    End Sub

    Private Shared Sub Type(ByVal f As Form, ByVal name As String, ByVal text As String)
        Dim t As TextBox = Box(f, name)
        t.Focus()
        UI.Pump()
        ' Nothing is pumped after setting Text; the next Click or Move is what lets the form react
        ' to it.
        t.Text = text
    End Sub

    Private Shared Function Box(ByVal f As Form, ByVal name As String) As TextBox
        Return CType(f.Controls.Find(name, True)(0), TextBox)
    End Function

    <Fact>
    Public Sub CustomerFormCycle()
        Db.Clear()
        Db.Exec("INSERT INTO Customer(CustomerID, CustomerName) VALUES ('K1', '一') INSERT INTO Customer(CustomerID, CustomerName) VALUES ('K2', '二')")
        Dim seen As New List(Of String)
        UI.Run(Sub()
                   UI.Texts.Clear()
                   Dim f As New CustomerForm.frmCustomer
                   f.Show()
                   UI.Pump()
                   seen.Add(Box(f, "txCustomerID").Text)
                   Move(f, "bnNext")
                   seen.Add(Box(f, "txCustomerID").Text)
                   ' Saving a new record with only a name typed is refused with the missing-ID
                   ' text, the first one recorded.
                   Click(f, "bnAdd")
                   Type(f, "txCustomerName", "三")
                   Click(f, "bnUpdate")
                   Type(f, "txCustomerID", "K3")
                   ' Answers are queued before the click, in the order the texts appear: OK for
                   ' the save notice, then No when asked whether to add another.
                   UI.Answers.Enqueue(DialogResult.OK)
                   UI.Answers.Enqueue(DialogResult.No)
                   Click(f, "bnUpdate")
                   Move(f, "bnFirst")
                   Type(f, "txCustomerName", "壹")
                   Box(f, "txCustomerID").Focus()
                   UI.Pump()
                   ' Typing in K1's name and leaving the box enables bnUpdate.
                   seen.Add(f.Controls.Find("bnUpdate", True)(0).Enabled.ToString())
                   ' Yes answers the unsaved-changes question raised by moving away, so K1's new
                   ' name is saved, which the check after UI.Run reads back.
                   UI.Answers.Enqueue(DialogResult.Yes)
                   Move(f, "bnLast")
                   seen.Add(Box(f, "txCustomerID").Text)
                   Click(f, "bnCancel")
                   ' Yes confirms deleting K3, the record shown, so K1 and K2 remain, as the count
                   ' of 2 shows.
                   UI.Answers.Enqueue(DialogResult.Yes)
                   Click(f, "bnDelete")
                   seen.Add(f.Controls.Find("bnAdd", True)(0).Enabled.ToString())
                   f.Close()
               End Sub)
        Assert.Equal(New String() {"K1", "K2", "True", "K3", "True"}, seen.ToArray())
        Assert.Equal(New String() {"CustomerID 尚未輸入", "資料更新完成!", "是否繼續新增資料？", "目前資料已經改變, 是否先儲存異動資料?", "資料更新完成!", "確定刪除本筆記錄嗎?", "資料更新完成!"}, UI.Texts.ToArray())
        Assert.Equal("壹", Db.Scalar("SELECT CustomerName FROM Customer WHERE CustomerID = 'K1'"))
        Assert.Equal(2, CInt(Db.Scalar("SELECT COUNT(*) FROM Customer")))
    End Sub

    <Fact>
    Public Sub UnregisteredCopyStopsAddingPastAThousandRecords()
        Db.Clear()
        Dim c As New MidaTo.Customer
        Dim ds As DataSet = c.CreateDataSet()
        ' 10000 to 11000 inclusive is 1001 customers, one past a thousand.
        For i As Integer = 10000 To 11000
            Dim r As DataRow = ds.Tables(0).NewRow()
            r("CustomerID") = i.ToString()
            ds.Tables(0).Rows.Add(r)
        Next
        Assert.True(CType(c, SBPIDAL.IDAL).UpdateData(ds))
        ' Starting True means the assertion passes only if the form really disabled bnAdd.
        Dim enabled As Boolean = True
        UI.Run(Sub()
                   Dim f As New CustomerForm.frmCustomer
                   f.Show()
                   UI.Pump()
                   enabled = f.Controls.Find("bnAdd", True)(0).Enabled
                   f.Close()
               End Sub)
        Assert.False(enabled)
    End Sub
End Class
