' Common parent that makes every clearing class implement ClearData on top of DataObject.
Imports SBPDAL
Public MustInherit Class clsBase
    Inherits DataObject
    Friend MustOverride Function ClearData() As Boolean
End Class
