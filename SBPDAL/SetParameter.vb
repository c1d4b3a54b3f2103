Imports System.Data.SqlClient
''' <summary>
''' The company's parameters for report headers, read once from the Parameter table (the rows
''' sp_ParamUpdate writes).
''' </summary>
Public Class SetParameter
    Inherits DataObject
    ''' <summary>
    ''' Keys are the ParName values with spaces trimmed. A Hashtable compares keys case-sensitively,
    ''' so a property finds its value only under exactly its own spelling.
    ''' </summary>
    Private mParameters As New Hashtable

    Public Sub New()
        Dim cn As New SqlConnection(ConnectionString)
        Dim cmd As New SqlCommand("SELECT ParName, ParValue FROM Parameter", cn)
        Try
            cn.Open()
            Dim dr As SqlDataReader = cmd.ExecuteReader()
            While dr.Read()
                ' A NULL ParValue is stored as "". If a name appears twice, the row read last
                ' overwrites the earlier one.
                mParameters(dr.GetString(0).Trim) = IIf(dr.IsDBNull(1), "", dr(1))
            End While
            dr.Close()
        Catch ex As SqlException
            ' Without a database the report headers stay empty.
        End Try
        ' Each new SetParameter reads the table again; an instance never refreshes what it read.
        cn.Close()
    End Sub

    Private Function GetValue(ByVal strName As String) As String
        ' A name that is not in the table gives "" rather than Nothing, so report headers can use
        ' the result without a null check.
        Return CStr(IIf(mParameters.ContainsKey(strName), mParameters(strName), ""))
    End Function

    Public ReadOnly Property CompanyName() As String
        Get
            Return GetValue("CompanyName")
        End Get
    End Property

    Public ReadOnly Property ReportCompanyName() As String
        Get
            Return GetValue("ReportCompanyName")
        End Get
    End Property

    Public ReadOnly Property Address() As String
        Get
            Return GetValue("Address")
        End Get
    End Property

    Public ReadOnly Property Tel() As String
        Get
            Return GetValue("Tel")
        End Get
    End Property

    Public ReadOnly Property Fax() As String
        Get
            Return GetValue("Fax")
        End Get
    End Property
End Class
