''' <summary>
''' Nests site, controller and table settings. Each initialize allocates a one-element array and
''' initializes that element, so initializing a site cascades down to one controller, marks it with
''' ID -1, and gives it one initialized Table_Properties.
''' </summary>
Public Structure Site_Settings
    Dim site_name As String
    Dim Controllers() As Controller_Settings

    Public Sub initialize()
        ReDim Controllers(0)
        Controllers(0).initialize()
    End Sub

End Structure

Public Structure Controller_Settings
    Dim Controller_ID As Integer
    Dim Controller_tables_settings() As Table_Properties

    Public Sub initialize()
        Controller_ID = -1
        ReDim Controller_tables_settings(0)
        Controller_tables_settings(0).initialize()
    End Sub
End Structure

Public Structure Tables_Settings
    Dim table() As Table_Properties
    Public Sub initialize()
        ReDim table(0)
        table(0).initialize()
    End Sub
End Structure
