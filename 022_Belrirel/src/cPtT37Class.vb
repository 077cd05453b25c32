''' <summary>
''' Two holder structures group history data lists with raw byte buffers. ScaleMixedHistoryData
''' keeps them per female and male of two scales plus common data; ScaleSexedHistoryData keeps them
''' per scale plus common data. Their init must run before use, because structure fields start as
''' Nothing.
''' </summary>
Friend Structure ScaleMixedHistoryData

    Friend Female_1_Data As List(Of Object)
    Friend Male_1_Data As List(Of Object)
    Friend Female_2_Data As List(Of Object)
    Friend Male_2_Data As List(Of Object)
    Friend Common_Data As List(Of Object)


    Friend Female_1_Buffer() As Byte
    Friend Male_1_Buffer() As Byte
    Friend Female_2_Buffer() As Byte
    Friend Male_2_Buffer() As Byte
    Friend Common_Buffer() As Byte


    Sub init()
        Female_1_Data = New List(Of Object)
        Male_1_Data = New List(Of Object)
        Female_2_Data = New List(Of Object)
        Male_2_Data = New List(Of Object)
        Common_Data = New List(Of Object)

        ' Each buffer starts as a one-byte array rather than Nothing.
        ReDim Female_1_Buffer(0)
        ReDim Male_1_Buffer(0)
        ReDim Female_2_Buffer(0)
        ReDim Male_2_Buffer(0)
        ReDim Common_Buffer(0)

    End Sub

End Structure

Friend Structure ScaleSexedHistoryData

    Friend Scale_1_Data As List(Of Object)
    Friend Scale_2_Data As List(Of Object)
    Friend Common_Data As List(Of Object)


    Friend Scale_1_Buffer() As Byte
    Friend Scale_2_Buffer() As Byte
    Friend Common_Buffer() As Byte


    ''' <summary>
    ''' Same setup as the mixed structure: empty lists and one-byte buffers.
    ''' </summary>
    Sub init()
        Scale_1_Data = New List(Of Object)
        Scale_2_Data = New List(Of Object)
        Common_Data = New List(Of Object)

        ReDim Scale_1_Buffer(0)
        ReDim Scale_2_Buffer(0)
        ReDim Common_Buffer(0)

    End Sub

End Structure
