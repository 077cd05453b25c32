''' <summary>
''' Groups a UShort com field with a UInteger software field.
''' </summary>
Friend Structure TestVersion1_Struct

    Dim com As UShort
    Dim software As UInteger

End Structure
