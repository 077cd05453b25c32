''' <summary>
''' Value structures holding one series' color and enabled flag, plus a form's size, location and
''' state.
''' </summary>
Public Structure Series_Properties
    Dim series_color As Int32
    Dim enable_series As Boolean
End Structure

Public Structure form_settings
    Public form_size As Size
    Public form_location As Point
    Public form_state As Int32
End Structure
