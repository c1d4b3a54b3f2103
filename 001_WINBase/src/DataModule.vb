''' <summary>
''' Enumerations for form open or close state, data-entry modes, and navigation, edit and print
''' button kinds, each with explicit numeric values.
''' </summary>
Public Enum FormControlMode
    Open = 0
    Close = 1
End Enum


Public Enum FormActionMode
    None = 0
    Brows = 1
    Adding = 2
    Editing = 3
    AddingDetail = 4
    Cancel = 5

End Enum

Public Enum ButtonType As Short
    Lookup = 0
    DataLoad = 1
    MoveFirst = 2
    MovePrior = 3
    MoveNext = 4
    MoveLast = 5
    DataAdd = 6
    DataEdit = 7
    DataDelete = 8
    DataCancel = 9
    DataUpdate = 10
    PrintReport = 11
End Enum
