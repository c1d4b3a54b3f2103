''' <summary>
''' Base of the MidaTo record classes. UpdateData hands the deleted, added and modified rows of a
''' DataSet to the subclass and keeps the reason of the first failure for GetMessage.
''' </summary>
Public MustInherit Class DALBase
    Inherits DataObject
    Implements SBPIDAL.IDAL

    Private mstrMessage As String = ""

    Public MustOverride Function CreateDataSet() As DataSet
    Protected MustOverride Function RunAddData(ByRef inDS As DataSet) As Boolean
    Protected MustOverride Function RunDeleteData(ByRef inDS As DataSet) As Boolean
    Protected MustOverride Function RunModifyData(ByRef inDS As DataSet) As Boolean
    Protected MustOverride Function UpdateDataSet(ByRef inDS As DataSet) As Boolean

    Public Function UpdateData(ByVal inDS As DataSet) As Boolean Implements SBPIDAL.IDAL.UpdateData
        Dim dsChanges As DataSet
        mstrMessage = ""
        ' Deleted rows go first (a subclass deletes details before masters), then added rows
        ' (masters before details), then modified rows.
        dsChanges = inDS.GetChanges(DataRowState.Deleted)
        If Not dsChanges Is Nothing AndAlso Not RunDeleteData(dsChanges) Then Return False
        dsChanges = inDS.GetChanges(DataRowState.Added)
        If Not dsChanges Is Nothing AndAlso Not RunAddData(dsChanges) Then Return False
        dsChanges = inDS.GetChanges(DataRowState.Modified)
        If Not dsChanges Is Nothing AndAlso Not RunModifyData(dsChanges) Then Return False
        inDS.AcceptChanges()
        Return True
    End Function

    Public Function GetMessage(ByVal blnClear As Boolean) As String Implements SBPIDAL.IDAL.GetMessage
        GetMessage = mstrMessage
        If blnClear Then mstrMessage = ""
    End Function

    Protected Sub SetErrorMsg(ByVal strMessage As String)
        mstrMessage = strMessage
    End Sub

    Protected Sub SetErrorMsg(ByVal strMessage As String, ByVal intNumber As Integer)
        mstrMessage = (New ErrorCatch).ShowErrorMsgBox(intNumber, strMessage)
    End Sub

    ''' <summary>
    ''' The relation is named "Master.relationName", the name of the table the subclasses fill
    ''' with the related rows, so SingleFormBase finds both under one name.
    ''' </summary>
    Protected Function CreateDataRelation(ByVal tbParent As DataTable, ByVal tbChild As DataTable, ByVal strKeyColumn As String, ByVal strRelationName As String) As DataRelation
        Return New DataRelation(tbParent.TableName & "." & strRelationName, tbParent.Columns(strKeyColumn), tbChild.Columns(strKeyColumn), False)
    End Function
End Class
