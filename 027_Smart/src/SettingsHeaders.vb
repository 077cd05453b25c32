''' <summary>
''' Columns of the Settings table: the label, the value, the "Struct.Param" key that UpdateStruct
''' and ValueValidation find a row by (ParamNameColumn), and the row's own number.
''' </summary>
Public Enum SettingsHeaders
    Description = 0
    Value = 1
    Parameter = 2
    Change = 3
End Enum

''' <summary>
''' The label column of the Settings table under the name the variable fan rows use.
''' </summary>
Public Enum CATEGORY_COLUMNS
    Name = SettingsHeaders.Description
End Enum
