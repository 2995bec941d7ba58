' Lets callers read an implementing control's current value as one string.
Imports MyEnumTools.EnumSQL

Public Interface IMyControls
    Function GetValue() As String
End Interface
