' Two fixed-size record layouts for bird counts: mortality, culled, moved and initial chicks.
' Mortality and culled are Int16, while moved and initial chicks are Integer.
Imports DalnoMex.Utilities


Friend Structure BirdInventory_Struct

    ''' <summary>
    ''' VBFixedArray(2) gives an upper bound of 2, so three slots (0–2). Initialize must run before
    ''' use, because the array fields start as Nothing.
    ''' </summary>
    <VBFixedArray(2)> Public Total_Mortality() As Int16
    <VBFixedArray(2)> Public Total_Culled() As Int16
    <VBFixedArray(2)> Public Total_Moved() As Integer
    <VBFixedArray(2)> Public Initial_Chicks() As Integer

    Public Sub Initialize()
        ReDim Total_Mortality(2)
        ReDim Total_Culled(2)
        ReDim Total_Moved(2)
        ReDim Initial_Chicks(2)
    End Sub

End Structure

Friend Structure ComBirdInv_Struct

    <VBFixedArray(1)> Public Add_Mortality() As Int16
    <VBFixedArray(1)> Public Add_Culled() As Int16
    <VBFixedArray(1)> Public Add_Moved() As Integer
    <VBFixedArray(1)> Public Initial_Chicks() As Integer

    Public Sub Initialize()
        ReDim Add_Mortality(1)
        ReDim Add_Culled(1)
        ReDim Add_Moved(1)
        ReDim Initial_Chicks(1)
    End Sub

End Structure
