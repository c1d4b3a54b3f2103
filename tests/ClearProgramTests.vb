Imports jalroNex.SBPClear

Public Class ClearProgramTests
    <Fact>
    Public Sub MainWindowOpensWithNineButtonsAndBackupWarning()
        Dim names As New List(Of String)
        UI.Run(Sub()
                   UI.Texts.Clear()
                   Dim main As New frmClearMain
                   main.Show()
                   UI.Pump()
                   For Each c As Control In main.Controls.Find("Panel1", False)(0).Controls
                       If TypeOf c Is MyXPButton.MyXPButton Then names.Add(c.Name)
                   Next
                   main.Close()
               End Sub)
        Assert.Equal(9, names.Count)
        Assert.Contains("bnQuotation", names)
        Assert.Contains("執行清檔作業前,請先執行資料庫備份!!", UI.Texts)
    End Sub
End Class
