' Holds the two or four reference weights sent to the controller as a separate table. The
' constructor picks the command ID by memory version, InitializeTable sizes the weight array and
' record size by table version and platinum type, and CopyData converts the array through conv_buf
' in the requested direction. Other classes, such as BirdScaleSetting, read and write the weights
' through the 1-based default Weight property.
Imports DalnoMex

Friend Structure reference_weight_Struct

    Dim reference_weight() As Single

    ''' <summary>
    ''' ReDim with upper bound 1 gives two elements, indices 0 and 1.
    ''' </summary>
    Public Sub init()

        ReDim reference_weight(1)
    End Sub

End Structure


Public Class ReferenceWeight
    Inherits cPlatinumProTable


    Public m_structReference As Reference
    Public Reference_Size As Int32
    Public P_Type As Boolean

    Public Sub New(ByVal memory_version As DalnoMex.Memory_Version)

        ' Memory version 24 and later uses command 305; earlier versions use &H4F.
        If (memory_version) >= 24 Then
            m_intTableCommandID = 305
        Else
            m_intTableCommandID = &H4F
        End If

        m_boolReadTableSizeFromController = True

    End Sub

    ''' <summary>
    ''' The index runs from 1 to Reference_Size and maps to array slot index-1, so Weight(1) is slot
    ''' 0. Outside that range a message is shown, the getter returns 0 and the setter changes
    ''' nothing.
    ''' </summary>
    Default Public Property Weight(ByVal index As Integer) As Single
        Get
            If (index >= 1 And index <= Reference_Size) Then
                Return m_structReference.reference_weight(index - 1)
            Else
                MessageBox.Show("No weight at index " & index)
                Return 0.0
            End If

        End Get
        Set(ByVal value As Single)


            If (index >= 1 And index <= Reference_Size) Then
                m_structReference.reference_weight(index - 1) = value
            Else
                MessageBox.Show("No weight at index " & index)
            End If


        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, _
                                                 Optional ByVal RelatedObjects As _
                                                 System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Table version 1 always has two weights; later versions have four, except for the listed
        ' platinum types, which match the list in BirdScaleSetting.
        Select Case Table_Version

            Case 1
                m_structReference = New Reference(1)
                Reference_Size = 2
                P_Type = False
            Case Else


                Select Case m_enumPlatinumType


                    Case 1101, 1102, 1103, 1107, 1108, 1109, 1117, 1118, 1120
                        m_structReference = New Reference(1)
                        Reference_Size = 2
                        P_Type = False

                    Case Else
                        m_structReference = New Reference(3)
                        Reference_Size = 4
                        P_Type = True
                End Select
        End Select

        ' Reference_Size / 2 is 1 for two weights and 2 for four, so the sizeof result is scaled
        ' by that factor; one record spans the whole table.
        struct_size = CInt(Utilities.sizeof(m_structReference) * (Reference_Size / 2))

        m_intRecordSize = struct_size
        m_intTotalTableDataSize = CInt(m_intRecordSize)
    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer = 1

        Utilities.ElementConverterA(conv_buf, _
     m_structReference.reference_weight(0), data_direction, i)

        Utilities.ElementConverterA(conv_buf, _
           m_structReference.reference_weight(1), data_direction, i)

        ' Slots 2 and 3 exist only when P_Type is True, which InitializeTable sets only for table
        ' versions other than 1, so this guard matches the allocation.
        If (Table_Version >= 2) And (P_Type = True) Then
            Utilities.ElementConverterA(conv_buf, _
               m_structReference.reference_weight(2), data_direction, i)
            Utilities.ElementConverterA(conv_buf, _
               m_structReference.reference_weight(3), data_direction, i)
        End If


    End Sub


    ''' <summary>
    ''' Left empty, like the grid overrides below: BirdScaleSetting shows and edits these weights in
    ''' its own grid through Weight.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Return True


    End Function

    Public Overrides Sub SetRowsAndColsNum()


    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)


    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)




    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Int32, ByVal col_num As Int32, ByRef dg_table As DalnoMex.datagridTable)


    End Sub


    ''' <summary>
    ''' Reference(n) allocates n+1 weights because ReDim takes an upper bound, so 1 gives two and 3
    ''' gives four.
    ''' </summary>
    Public Class Reference

        Public reference_weight() As Single

        Public Sub New(ByVal SizeByVersion As Single)


            ReDim reference_weight(SizeByVersion)


        End Sub

    End Class
End Class
