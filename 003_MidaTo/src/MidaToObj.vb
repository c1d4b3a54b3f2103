' Writes one named parameter value through the sp_ParamUpdate stored procedure, on a connection it
' opens and closes itself, and turns the outcome into a message string for the caller.
Option Explicit On 

Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports SBPDAL


Public Class MidaToObj
    Inherits SBPDAL.DataObject
    Private objGetData As New GetData

    '更新單個參數值到Parameter裡面,返回執行結果或錯誤信息
    Public Function UpdateSingleParameter(ByVal xParName As String, ByVal xParValue As String) As String

        UpdateSingleParameter = ""
        Dim cnTemp As New SqlConnection(ConnectionString)
        Dim sccTemp As New SqlCommand("sp_ParamUpdate", cnTemp)

        cnTemp.Open()
        With sccTemp
            .CommandType = CommandType.StoredProcedure
            .Parameters.Add("@ParName", SqlDbType.VarChar, 20).Value = xParName
            .Parameters.Add("@ParValue", SqlDbType.VarChar, 200).Value = xParValue
            Try
                ' Success means the procedure reported at least one affected row, and zero rows
                ' gives the failure text. An execution error is returned as its message rather
                ' than thrown.
                UpdateSingleParameter = IIf(.ExecuteNonQuery >= 1, "更新成功!!", "更新失敗!!")
            Catch ex As Exception
                UpdateSingleParameter = ex.Message
            End Try
        End With
        cnTemp.Close()

    End Function
End Class
