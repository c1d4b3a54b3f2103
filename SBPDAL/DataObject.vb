''' <summary>
''' Base of every data class: the connection string comes from the appSettings key
''' ConnectSQLString (the same key MidaTo.Utility.DefaultConnDBString reads).
''' </summary>
Public Class DataObject
    Private mstrConnectionString As String = System.Configuration.ConfigurationManager.AppSettings("ConnectSQLString")

    Public ReadOnly Property ConnectionString() As String
        Get
            Return mstrConnectionString
        End Get
    End Property
End Class
