' Defines value-type records for screen settings: a main screen parameter entry with name, key,
' display and relevance flags, and two serializable theme tables, colors and Fonts. Each theme
' table is a set of parallel arrays, and entries at the same index across its arrays belong
' together. Initialize must run before copy_exist_set, because the copy writes into this
' instance's arrays by index and fails on an unallocated array. copy_exist_set merges a saved set
' over the current values entry by entry, keeping the current value wherever has_valid_value
' returns False.
Imports DocumentFormat.OpenXml
Imports TeldaRo.Logger
''' <summary>
''' Because this is a Structure, calling Copy or the Update subs on a value read out of a collection
''' changes only that copy, not the stored element.
''' </summary>
Public Structure MainScreenParameterDefinition
    Public ParameterName As String
    Public ParameterKey As String
    Public ParameterIsDisplay As Boolean
    Public IsRelevant As Boolean

    ''' <summary>
    ''' Overwrites all four fields, so afterwards this instance equals Src field for field.
    ''' </summary>
    Sub Copy(Src As MainScreenParameterDefinition)
        ParameterName = Src.ParameterName
        ParameterKey = Src.ParameterKey
        ParameterIsDisplay = Src.ParameterIsDisplay
        IsRelevant = Src.IsRelevant
    End Sub
    Sub UpdateDisplayStatus(value As Boolean)
        ParameterIsDisplay = value
    End Sub
    Sub UpdateRelevantStatus(value As Boolean)
        IsRelevant = value
    End Sub
End Structure
''' <summary>
''' VBFixedArray(5) declares an upper bound of 5, but the attribute does not allocate anything, so
''' every array field stays Nothing until Initialize runs.
''' </summary>
<Serializable()>
Public Structure colors
    <VBFixedArray(5)> Dim TableCaptionBackColor() As Integer
    <VBFixedArray(5)> Dim TableCaptionForeColor() As Integer


    <VBFixedArray(5)> Dim ColCaptionBackColor() As Integer
    <VBFixedArray(5)> Dim ColCaptionForeColor() As Integer


    <VBFixedArray(5)> Dim OddRowsBackColor() As Integer
    <VBFixedArray(5)> Dim EvenRowsBackColor() As Integer

    <VBFixedArray(5)> Dim OddRowsForeColor() As Integer
    <VBFixedArray(5)> Dim EvenRowsForeColor() As Integer


    <VBFixedArray(5)> Dim MainFirstBackColor() As Integer
    <VBFixedArray(5)> Dim MainFirstForeColor() As Integer
    <VBFixedArray(5)> Dim MainSecondBackColor() As Integer
    <VBFixedArray(5)> Dim MainSecondForeColor() As Integer
    <VBFixedArray(5)> Dim MainThirdBackColor() As Integer
    <VBFixedArray(5)> Dim MainThirdForeColor() As Integer

    <VBFixedArray(5)> Dim AlarmBackColor() As Integer
    <VBFixedArray(5)> Dim AlarmForeColor() As Integer

    ''' <summary>
    ''' Each ReDim(5) creates a fresh six-element array (indexes 0 to 5) of zeros and discards any
    ''' earlier contents, so calling this again resets every color.
    ''' </summary>
    Sub Initialize()
        ReDim TableCaptionBackColor(5)
        ReDim TableCaptionForeColor(5)

        ReDim ColCaptionBackColor(5)
        ReDim ColCaptionForeColor(5)


        ReDim OddRowsBackColor(5)
        ReDim EvenRowsBackColor(5)

        ReDim OddRowsForeColor(5)
        ReDim EvenRowsForeColor(5)

        ReDim MainFirstBackColor(5)
        ReDim MainFirstForeColor(5)
        ReDim MainSecondBackColor(5)
        ReDim MainSecondForeColor(5)
        ReDim MainThirdBackColor(5)
        ReDim MainThirdForeColor(5)

        ReDim AlarmBackColor(5)
        ReDim AlarmForeColor(5)
    End Sub
    Sub copy_exist_set(exist_set As colors)
        ' The length of TableCaptionBackColor sets the count for all sixteen arrays. Any array
        ' that is shorter here or in exist_set throws IndexOutOfRangeException.
        ' A saved set without colors (a Config.xml with no AppColorsSettings) leaves this set unchanged.
        If IsNothing(exist_set.TableCaptionBackColor) Then Exit Sub
        ' The bound comes from exist_set; when both sets come from Initialize, i runs from 0 to 5.
        For i As Integer = 0 To exist_set.TableCaptionBackColor.Length - 1
            ' Each entry is copied only when has_valid_value(0, Nothing) returns True, otherwise
            ' this set keeps its current value. If this instance was never initialized, the
            ' assignment throws NullReferenceException.
            If exist_set.TableCaptionBackColor(i).has_valid_value(0, Nothing) Then TableCaptionBackColor(i) = exist_set.TableCaptionBackColor(i)
            If exist_set.TableCaptionForeColor(i).has_valid_value(0, Nothing) Then TableCaptionForeColor(i) = exist_set.TableCaptionForeColor(i)
            If exist_set.ColCaptionBackColor(i).has_valid_value(0, Nothing) Then ColCaptionBackColor(i) = exist_set.ColCaptionBackColor(i)
            If exist_set.ColCaptionForeColor(i).has_valid_value(0, Nothing) Then ColCaptionForeColor(i) = exist_set.ColCaptionForeColor(i)
            If exist_set.OddRowsBackColor(i).has_valid_value(0, Nothing) Then OddRowsBackColor(i) = exist_set.OddRowsBackColor(i)
            If exist_set.EvenRowsBackColor(i).has_valid_value(0, Nothing) Then EvenRowsBackColor(i) = exist_set.EvenRowsBackColor(i)
            If exist_set.OddRowsForeColor(i).has_valid_value(0, Nothing) Then OddRowsForeColor(i) = exist_set.OddRowsForeColor(i)
            If exist_set.EvenRowsForeColor(i).has_valid_value(0, Nothing) Then EvenRowsForeColor(i) = exist_set.EvenRowsForeColor(i)
            If exist_set.MainFirstBackColor(i).has_valid_value(0, Nothing) Then MainFirstBackColor(i) = exist_set.MainFirstBackColor(i)
            If exist_set.MainFirstForeColor(i).has_valid_value(0, Nothing) Then MainFirstForeColor(i) = exist_set.MainFirstForeColor(i)
            If exist_set.MainSecondBackColor(i).has_valid_value(0, Nothing) Then MainSecondBackColor(i) = exist_set.MainSecondBackColor(i)
            If exist_set.MainSecondForeColor(i).has_valid_value(0, Nothing) Then MainSecondForeColor(i) = exist_set.MainSecondForeColor(i)
            If exist_set.MainThirdBackColor(i).has_valid_value(0, Nothing) Then MainThirdBackColor(i) = exist_set.MainThirdBackColor(i)
            If exist_set.MainThirdForeColor(i).has_valid_value(0, Nothing) Then MainThirdForeColor(i) = exist_set.MainThirdForeColor(i)
            If exist_set.AlarmBackColor(i).has_valid_value(0, Nothing) Then AlarmBackColor(i) = exist_set.AlarmBackColor(i)
            If exist_set.AlarmForeColor(i).has_valid_value(0, Nothing) Then AlarmForeColor(i) = exist_set.AlarmForeColor(i)

        Next

    End Sub
End Structure
''' <summary>
''' Twelve arrays form four groups of size, style and name: main screen, tables, menus and table
''' caption. All four groups share one index.
''' </summary>
<Serializable()>
Public Structure Fonts
    <VBFixedArray(5)> Dim Main_Screen_FontSize() As Single
    <VBFixedArray(5)> Dim Main_Screen_FontStyle() As System.Drawing.FontStyle
    <VBFixedArray(5)> Dim Main_Screen_FontName() As String
    <VBFixedArray(5)> Dim Tables_FontSize() As Single
    <VBFixedArray(5)> Dim Tables_FontStyle() As System.Drawing.FontStyle
    <VBFixedArray(5)> Dim Tables_FontName() As String
    <VBFixedArray(5)> Dim Menus_FontSize() As Single
    <VBFixedArray(5)> Dim Menus_FontStyle() As System.Drawing.FontStyle
    <VBFixedArray(5)> Dim Menus_FontName() As String
    <VBFixedArray(5)> Dim TableCaption_FontSize() As Single
    <VBFixedArray(5)> Dim TableCaption_FontStyle() As System.Drawing.FontStyle
    <VBFixedArray(5)> Dim TableCaption_FontName() As String
    ''' <summary>
    ''' With MenusPortionOnly True, only the menus and table caption arrays are reallocated, and the
    ''' main screen and tables arrays keep their contents. New style entries are 0, which is
    ''' FontStyle.Regular, and new name entries are Nothing.
    ''' </summary>
    Sub Initialize(Optional MenusPortionOnly As Boolean = False)
        If Not MenusPortionOnly Then
            ReDim Main_Screen_FontSize(5)
            ReDim Main_Screen_FontStyle(5)
            ReDim Main_Screen_FontName(5)
            ReDim Tables_FontSize(5)
            ReDim Tables_FontStyle(5)
            ReDim Tables_FontName(5)
        End If
        ReDim Menus_FontSize(5)
        ReDim Menus_FontStyle(5)
        ReDim Menus_FontName(5)
        ReDim TableCaption_FontSize(5)
        ReDim TableCaption_FontStyle(5)
        ReDim TableCaption_FontName(5)

    End Sub
    Sub copy_exist_set(exist_set As Fonts)
        ' This flag becomes False when the saved set has no menu arrays, which tells the second
        ' loop to skip the menus and caption groups.
        Dim Menus_exist As Boolean = True
        ' A saved set without main screen names leaves this set completely unchanged, even if its
        ' other arrays are present.
        If IsNothing(exist_set.Main_Screen_FontName) Then Exit Sub
        ' If the saved set has no menu names, the menus and caption arrays are reset here. They
        ' are then seeded from the saved table fonts at each index, so menus and captions start
        ' out looking like the tables.
        If exist_set.Menus_FontName Is Nothing Then
            Initialize(True)
            Menus_exist = False
            ' The count comes from Main_Screen_FontName, so the saved Tables arrays must be at
            ' least that long or the loop throws IndexOutOfRangeException.
            For i As Integer = 0 To exist_set.Main_Screen_FontName.Length - 1
                ' Unlike the second loop, this seeding copies every value without checking
                ' has_valid_value.
                Menus_FontSize(i) = exist_set.Tables_FontSize(i)
                Menus_FontStyle(i) = exist_set.Tables_FontStyle(i)
                Menus_FontName(i) = exist_set.Tables_FontName(i)
                TableCaption_FontSize(i) = exist_set.Tables_FontSize(i)
                TableCaption_FontStyle(i) = exist_set.Tables_FontStyle(i)
                TableCaption_FontName(i) = exist_set.Tables_FontName(i)


            Next


        End If
        ' Every entry goes through has_valid_value before it is copied. The second and third
        ' arguments change with the field type: 0 and 11 for sizes, an empty string and a font
        ' name for names, and Nothing with Bold or Regular for styles.
        For i As Integer = 0 To exist_set.Main_Screen_FontName.Length - 1
            If exist_set.Main_Screen_FontSize(i).has_valid_value(0, 11) Then Main_Screen_FontSize(i) = exist_set.Main_Screen_FontSize(i)
            If exist_set.Main_Screen_FontStyle(i).has_valid_value(Nothing, System.Drawing.FontStyle.Bold) Then Main_Screen_FontStyle(i) = exist_set.Main_Screen_FontStyle(i)
            If exist_set.Main_Screen_FontName(i).has_valid_value("", "Arial Unicode MS") Then Main_Screen_FontName(i) = exist_set.Main_Screen_FontName(i)


            If exist_set.Tables_FontSize(i).has_valid_value(0, 11) Then Tables_FontSize(i) = exist_set.Tables_FontSize(i)
            If exist_set.Tables_FontStyle(i).has_valid_value(Nothing, System.Drawing.FontStyle.Regular) Then Tables_FontStyle(i) = exist_set.Tables_FontStyle(i)
            If exist_set.Tables_FontName(i).has_valid_value("", "Arial Unicode MS") Then Tables_FontName(i) = exist_set.Tables_FontName(i)
            ' When the saved set had no menus, this block is skipped, so the table-derived values
            ' seeded above stay in place.
            If Menus_exist Then
                If exist_set.Menus_FontSize(i).has_valid_value(0, 11) Then Menus_FontSize(i) = exist_set.Menus_FontSize(i)
                If exist_set.Menus_FontStyle(i).has_valid_value(Nothing, System.Drawing.FontStyle.Bold) Then Menus_FontStyle(i) = exist_set.Menus_FontStyle(i)
                If exist_set.Menus_FontName(i).has_valid_value("", "Arial Unicode MS") Then Menus_FontName(i) = exist_set.Menus_FontName(i)


                If exist_set.TableCaption_FontSize(i).has_valid_value(0, 11) Then TableCaption_FontSize(i) = exist_set.TableCaption_FontSize(i)
                If exist_set.TableCaption_FontStyle(i).has_valid_value(Nothing, System.Drawing.FontStyle.Regular) Then TableCaption_FontStyle(i) = exist_set.TableCaption_FontStyle(i)
                If exist_set.TableCaption_FontName(i).has_valid_value("", "Arial Unicode MS") Then TableCaption_FontName(i) = exist_set.TableCaption_FontName(i)

            End If

        Next


    End Sub

End Structure
