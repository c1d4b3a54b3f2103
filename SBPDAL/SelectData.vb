Imports System.Data.SqlClient
''' <summary>
''' The lookup lists: for a kind such as "CustomerID" or "PurchaseID" the records' IDs with the
''' column that names them, ordered by ID.
''' </summary>
Public Class SelectData
    Inherits DataObject

    ''' <summary>
    ''' The kind is the calling box's key with any Beg or End prefix dropped, so the begin and end
    ''' boxes of one kind, such as "BegDeliveryID" and "EndDeliveryID", both arrive here as
    ''' "DeliveryID".
    ''' </summary>
    Public Function CreateDataSet(ByVal strKind As String) As DataSet
        Dim strSQL As String
        Select Case strKind
            Case "SalesManID"
                strSQL = "SELECT SalesManID, ChineseName FROM SalesMan ORDER BY SalesManID"
            Case "CustomerID"
                strSQL = "SELECT CustomerID, CustomerAttribName FROM Customer ORDER BY CustomerID"
            Case "SupplierID"
                strSQL = "SELECT SupplierID, SupplierAttribName FROM Supplier ORDER BY SupplierID"
            Case "ProductID"
                strSQL = "SELECT ProductID, ProductName FROM Product ORDER BY ProductID"
            Case "PurchaseID"
                ' CONVERT style 111 turns the date into yyyy/mm/dd text, so the list shows the
                ' document's date with no time part.
                strSQL = "SELECT PurchaseID, CONVERT(varchar, PurchaseDate, 111) AS PurchaseDate FROM PurchaseMaster ORDER BY PurchaseID"
            Case "DeliveryID"
                strSQL = "SELECT DeliveryID, CONVERT(varchar, DeliveryDate, 111) AS DeliveryDate FROM DeliveryMaster ORDER BY DeliveryID"
            Case "ReceiveID"
                strSQL = "SELECT ReceiveID, CONVERT(varchar, ReceiveDate, 111) AS ReceiveDate FROM AccountReceivableMaster ORDER BY ReceiveID"
            Case "PaymentID"
                strSQL = "SELECT PaymentID, CONVERT(varchar, PayDate, 111) AS PayDate FROM AccountPayableMaster ORDER BY PaymentID"
            Case "QuotationNo"
                strSQL = "SELECT QuotationNo, CONVERT(varchar, QuotationDate, 111) AS QuotationDate FROM QuotationMaster ORDER BY QuotationNo"
            Case "HProductID"
                ' Only products that have an HProductID are listed, and ProductID comes third, so
                ' frmSelectData shows it as an extra column.
                strSQL = "SELECT HProductID, HItemSpec, ProductID FROM Product WHERE HProductID IS NOT NULL ORDER BY HProductID"
            Case Else
                ' An unknown kind throws ArgumentException, and frmSelectData's Load does not
                ' catch it.
                Throw New ArgumentException(strKind)
        End Select
        Dim ds As New DataSet
        Dim sda As New SqlDataAdapter(strSQL, ConnectionString)
        ' The table is named after the kind, but frmSelectData reads Tables(0), so that name is
        ' not what it relies on.
        sda.Fill(ds, strKind)
        Return ds
    End Function
End Class
