''' <summary>
''' Bird inventory as the controller sends it (table 14): three entries per field.
''' </summary>
Friend Structure BirdInventory_Struct
    <VBFixedArray(2)> Dim Total_Mortality() As Int16
    <VBFixedArray(2)> Dim Total_Culled() As Int16
    <VBFixedArray(2)> Dim Total_Moved() As Int32
    <VBFixedArray(2)> Dim Initial_Chicks() As Int32
    Sub Initialize()
        ReDim Total_Mortality(2)
        ReDim Total_Culled(2)
        ReDim Total_Moved(2)
        ReDim Initial_Chicks(2)
    End Sub
End Structure

''' <summary>
''' The day's additions sent to the controller (table 118): one entry per BirdInventory.FemaleMale.
''' </summary>
Friend Structure ComBirdInv_Struct
    <VBFixedArray(1)> Dim Add_Mortality() As Int16
    <VBFixedArray(1)> Dim Add_Culled() As Int16
    <VBFixedArray(1)> Dim Add_Moved() As Int32
    <VBFixedArray(1)> Dim Initial_Chicks() As Int32
    Sub Initialize()
        ReDim Add_Mortality(1)
        ReDim Add_Culled(1)
        ReDim Add_Moved(1)
        ReDim Initial_Chicks(1)
    End Sub
End Structure
