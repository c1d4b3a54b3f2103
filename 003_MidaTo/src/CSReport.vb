' Loads cost report data for a product ID range and a date range by running one of several stored
' procedures and filling a DataSet. Callers set the range and cost-type properties first, then
' call CreateDataset with a report name, which reads the stored fields when it builds the command
' parameters. The date setters may call RunStoreProcedure, which opens its own connection to fetch
' the earliest or latest date when the input is not a date. One data adapter field is shared by
' every CreateDataset call and gets a new select command each time.
Imports System.Data.SqlClient
Imports System.Configuration.ConfigurationSettings

Public Class CSReport
    Inherits SBPDAL.DataObject

    Private objUti As New Utility
    ''' <summary>
    ''' Shared by every CreateDataset call; each call replaces its SelectCommand before filling.
    ''' </summary>
    Private sdaCS As New SqlDataAdapter

    Private mstrBegID As String = ""
    ''' <summary>
    ''' With no EndID set, the upper bound is Chr(255) alone, a high character, so IDs starting with
    ''' ordinary characters sort below it.
    ''' </summary>
    Private mstrEndID As String = Chr(255)
    ''' <summary>
    ''' The defaults 1911/1/1 and 2070/12/31 lie inside the SmallDateTime range (1900-01-01 to
    ''' 2079-06-06) that the procedures' date parameters use.
    ''' </summary>
    Private mstrBegDate As String = "1911/1/1"
    Private mstrEndDate As String = "2070/12/31"
    Private mstrAvgCost As String = "MAvgCost"
    Private iCostType As String = "0"
    Private miDecimal As Integer = 2
    Private bZeroPrint As Boolean = True

    ''' <summary>
    ''' Begin ID
    ''' </summary>
    Public WriteOnly Property BegID() As String
        Set(ByVal Value As String)
            mstrBegID = Value
        End Set
    End Property

    ''' <summary>
    ''' End ID
    ''' </summary>
    Public WriteOnly Property EndID() As String
        Set(ByVal Value As String)
            ' The Chr(255) suffix makes the bound sort after IDs that begin with the typed text,
            ' so for end "A100", an ID such as "A100-1" still falls in the range.
            mstrEndID = Value & Chr(255)
        End Set
    End Property

    ''' <summary>
    ''' Begin Date
    ''' </summary>
    Public Property BegDate() As String
        Get
            Return mstrBegDate

        End Get
        Set(ByVal BegDate As String)
            ' IIf evaluates both arguments, so the Min lookup runs on every set, even for a valid
            ' date; a non-date input such as "" takes the lookup's result instead.
            mstrBegDate = IIf(IsDate(BegDate), BegDate, RunStoreProcedure("Min")).ToString
            ' If the lookup result is not a date either, the bound falls back to the earliest
            ' default before formatting.
            If Not IsDate(mstrBegDate) Then
                mstrBegDate = "1911/01/01"
            End If
            mstrBegDate = objUti.FormatDateString(mstrBegDate)
        End Set
    End Property

    ''' <summary>
    ''' End Date
    ''' </summary>
    Public Property EndDate() As String
        Get
            Return mstrEndDate
        End Get
        Set(ByVal EndDate As String)
            ' Mirrors BegDate with the Max lookup, falling back to 2070/12/31 when neither the
            ' input nor the lookup result is a date.
            mstrEndDate = IIf(IsDate(EndDate), EndDate, RunStoreProcedure("Max")).ToString
            If Not IsDate(mstrEndDate) Then
                mstrEndDate = "2070/12/31"
            End If
            mstrEndDate = objUti.FormatDateString(mstrEndDate)
        End Set
    End Property

    ''' <summary>
    ''' Average Cost
    ''' </summary>
    Public Property AvgCostType() As String
        Get
            Return iCostType
        End Get
        Set(ByVal Value As String)
            iCostType = Value
            ' Only "0" and "1" change the column. Setting "1" and then "2" leaves YAvgCost in use
            ' while AvgCostType returns "2".
            Select Case Value
                Case "0"
                    mstrAvgCost = "MAvgCost"
                Case "1"
                    mstrAvgCost = "YAvgCost"
            End Select
        End Set
    End Property
    Public WriteOnly Property ZeroPrint() As Boolean
        Set(ByVal Value As Boolean)
            bZeroPrint = Value
        End Set
    End Property

    ''' <summary>
    ''' Opens a separate connection and asks sp_GetCost2Date for a single value, passing "Min" or
    ''' "Max"; the date setters use this as their fallback bound.
    ''' </summary>
    Private Function RunStoreProcedure(ByVal strMinMax As String) As String

        Dim cmdCMD As New SqlClient.SqlCommand
        Dim cnnGetMinMaxDate As New SqlClient.SqlConnection(ConnectionString)
        Dim CustebeginDate As String
        Dim ErrorContents As Exception
        cnnGetMinMaxDate.Open()

        With cmdCMD
            .Connection = cnnGetMinMaxDate
            .CommandText = "sp_GetCost2Date"
            .CommandType = CommandType.StoredProcedure

            '@MinMax nvarchar(10)

            .Parameters.Add(New SqlClient.SqlParameter("@MinMax", SqlDbType.NVarChar, 10))
            .Parameters("@MinMax").Value = strMinMax
            ' An error while executing is caught, so the function returns Nothing. An error while
            ' opening the connection reaches the caller.
            Try
                CustebeginDate = .ExecuteScalar
            Catch ErrorContents

            End Try

        End With
        cnnGetMinMaxDate.Close()

        Return CustebeginDate

    End Function

    ''' <summary>
    ''' Each report name runs one procedure and fills its own table: CostData, CostLedger,
    ''' sp_CostProfit or CostCalProfit. An unknown name returns an empty DataSet, and errors inside
    ''' the Try reach the caller.
    ''' </summary>
    Public Function CreateDataset(ByVal strReportName As String) As DataSet

        Dim ds As New DataSet
        Dim cnConnect As New SqlClient.SqlConnection(ConnectionString)
        Dim cmdCommand As SqlCommand = New SqlCommand
        Try

            With cmdCommand
                cnConnect.Open()
                .Connection = cnConnect
                .CommandType = CommandType.StoredProcedure
            End With

            Select Case strReportName

                ' CS210 and AD100 send only the end date with the product range; BegDate is not
                ' sent to sp_CostData.
                Case "CS210", "AD100"
                    With cmdCommand
                        .CommandText = "sp_CostData"
                        .Parameters.Add("@EndDate", System.Data.SqlDbType.SmallDateTime).Value = mstrEndDate
                        .Parameters.Add("@BegProductID", SqlDbType.VarChar, 20).Value = mstrBegID
                        .Parameters.Add("@EndProductID", SqlDbType.VarChar, 20).Value = mstrEndID
                        .Parameters.Add("@AvgCost", SqlDbType.VarChar, 10).Value = mstrAvgCost

                    End With

                    sdaCS.SelectCommand = cmdCommand
                    sdaCS.Fill(ds, "CostData")

                Case "CS220"

                    With cmdCommand
                        .CommandText = "sp_CostLedger"
                        .Parameters.Add("@BegDate", System.Data.SqlDbType.SmallDateTime).Value = mstrBegDate
                        .Parameters.Add("@EndDate", System.Data.SqlDbType.SmallDateTime).Value = mstrEndDate
                        .Parameters.Add("@BegProductID", SqlDbType.VarChar, 20).Value = mstrBegID
                        .Parameters.Add("@EndProductID", SqlDbType.VarChar, 20).Value = mstrEndID
                        .Parameters.Add("@AvgCost", SqlDbType.VarChar, 10).Value = mstrAvgCost

                    End With

                    sdaCS.SelectCommand = cmdCommand
                    sdaCS.Fill(ds, "CostLedger")

                Case "CS230"
                    With cmdCommand
                        .CommandText = "sp_CostProfit"
                        .Parameters.Add("@BegDate", System.Data.SqlDbType.SmallDateTime).Value = mstrBegDate
                        .Parameters.Add("@EndDate", System.Data.SqlDbType.SmallDateTime).Value = mstrEndDate
                        .Parameters.Add("@BegProductID", SqlDbType.VarChar, 20).Value = mstrBegID
                        .Parameters.Add("@EndProductID", SqlDbType.VarChar, 20).Value = mstrEndID
                        .Parameters.Add("@AvgCost", SqlDbType.VarChar, 10).Value = mstrAvgCost

                    End With

                    sdaCS.SelectCommand = cmdCommand
                    ' The table is named "sp_CostProfit", unlike the other reports, and callers
                    ' must look it up by that name.
                    sdaCS.Fill(ds, "sp_CostProfit")

                Case "CS240"
                    With cmdCommand
                        ' CS240 sends no product range, so BegID and EndID have no effect on this
                        ' report.
                        .CommandText = "sp_CostCalProfit"
                        .Parameters.Add("@BegDate", System.Data.SqlDbType.SmallDateTime).Value = mstrBegDate
                        .Parameters.Add("@EndDate", System.Data.SqlDbType.SmallDateTime).Value = mstrEndDate
                        .Parameters.Add("@AvgCost", SqlDbType.VarChar, 10).Value = mstrAvgCost
                    End With

                    sdaCS.SelectCommand = cmdCommand
                    sdaCS.Fill(ds, "CostCalProfit")

            End Select

            cnConnect.Close()

        Catch ex As Exception
            ' Closes the connection before Throw rethrows the original exception with its stack
            ' trace intact.
            cnConnect.Close()
            Throw
        End Try

        Return ds

    End Function


End Class
