Imports System.Data.SqlClient
''' <summary>
''' The registration check. No registration key exists for this copy, so CheckRegisterCode
''' answers unregistered and the unregistered limits (1000 records, no maker name on reports)
''' stay in force.
''' </summary>
Public Class SY150
    Inherits DataObject

    Public Function CheckRegisterCode() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' The number of records the unregistered limit counts: the largest of the record tables.
    ''' </summary>
    Public Function DataCount() As Integer
        Dim cn As New SqlConnection(ConnectionString)
        Dim cmd As New SqlCommand("SELECT COUNT(*) FROM Customer SELECT COUNT(*) FROM Supplier SELECT COUNT(*) FROM Product", cn)
        cn.Open()
        Dim dr As SqlDataReader = cmd.ExecuteReader()
        Do
            If dr.Read() Then DataCount = Math.Max(DataCount, dr.GetInt32(0))
        Loop While dr.NextResult()
        dr.Close()
        cn.Close()
    End Function
End Class
