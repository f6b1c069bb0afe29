' Stands in for the enums of ADO (the ADODB COM library), with only the members that SpyCorder2 names.
Public Enum DataTypeEnum
    adInteger = 3
    adDate = 7
    adVarWChar = 202
End Enum

Public Enum ParameterDirectionEnum
    adParamInput = 1
End Enum

Public Enum CursorTypeEnum
    adOpenDynamic = 2
End Enum

Public Enum LockTypeEnum
    adLockOptimistic = 3
End Enum
