''' <summary>
''' What a record form (WINBase.SingleFormBase) needs from its data-access object: save the
''' DataSet's changes and tell why a save failed.
''' </summary>
Public Interface IDAL
    Function UpdateData(ByVal inDS As DataSet) As Boolean
    Function GetMessage(ByVal blnClear As Boolean) As String
End Interface
