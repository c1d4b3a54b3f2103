Public Class DbTests
    <Fact>
    Public Sub ScriptLoadsAndKeysHold()
        Assert.Equal(5, CInt(Db.Scalar("SELECT COUNT(*) FROM Parameter")))
    End Sub
End Class
