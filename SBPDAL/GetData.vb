Imports System.Data.SqlClient
''' <summary>
''' Small look-ups shared by the MidaTo classes.
''' </summary>
Public Class GetData
    Inherits DataObject

    ''' <summary>
    ''' Runs one of the sp_GetXxxDate procedures with @MinMax ("Min" or "Max") and returns the date
    ''' it gives; a failure gives Nothing, which the callers replace with their defaults.
    ''' </summary>
    Public Function RunGetDate_SP(ByVal strMinMax As String, ByVal strSPName As String) As String
        Dim cn As New SqlConnection(ConnectionString)
        Dim cmd As New SqlCommand(strSPName, cn)
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Parameters.Add("@MinMax", SqlDbType.NVarChar, 10).Value = strMinMax
        Try
            cn.Open()
            RunGetDate_SP = CStr(cmd.ExecuteScalar())
        Catch ex As Exception
            RunGetDate_SP = Nothing
        End Try
        cn.Close()
    End Function

    ''' <summary>
    ''' The customers whose unified number (Customer.InvoiceNo) is strUnifyNo.
    ''' </summary>
    Public Function GetCustomerData2(ByVal strUnifyNo As String) As DataSet
        Dim ds As New DataSet
        Dim sda As New SqlDataAdapter("SELECT * FROM Customer WHERE InvoiceNo=@UnifyNo ORDER BY CustomerID", ConnectionString)
        sda.SelectCommand.Parameters.Add("@UnifyNo", SqlDbType.VarChar, 8).Value = strUnifyNo
        sda.Fill(ds, "Customer")
        Return ds
    End Function
End Class
