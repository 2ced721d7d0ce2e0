''' <summary>
''' Eleven values numbered from 0 in order: seven names carry a form code, followed by Type_None,
''' Type_All, Type_Include and Type_ComboBox.
''' </summary>
Public Enum ClientTypeReturn
    Type_1040_I
    Type_1120_C
    Type_1120S_S
    Type_1065_P
    Type_1041_F
    Type_990_T
    Type_706_F
    Type_None
    Type_All
    Type_Include
    Type_ComboBox

End Enum
