' Reads a housekeeping table of per-silo scale data from the controller and shows it as a
' read-only grid, one row per silo. InitializeTable must run first: it fixes the silo count, the
' structure arrays and the record size that CopyData and the grid methods depend on. CopyData
' moves each array between the conversion buffer and the structure, and
' ConvertDataFromStructureToDataTable turns the stored values into rows. The number of rows shown
' can be smaller than the number of silos read.
Imports DalnoMex
Public Class HK_FeedBin : Inherits cPlatinumProTable

#Region ":: PRIVATE MEMBERS"

    Private m_structHK As HK_SiloStruct
    Private m_ListStrFeedGridColumnsHeader As New List(Of String)
    Private NumSiloForDisplay As Byte

#End Region

    ''' <summary>
    ''' Newer memory versions use a different table command ID for the same data.
    ''' </summary>
    Public Sub New(ByVal memory_version As DalnoMex.Memory_Version)
        If (memory_version >= Memory_Version.Memory_Version_22_0) Then
            m_intTableCommandID = 296
        Else
            m_intTableCommandID = 161
        End If
        m_boolShowDownGrid = True
        _ShowColumnsHeader = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' These five headers are matched to grid columns by index in PrepareGridForDisplay, so
        ' their order must follow the column order used in ConvertDataFromStructureToDataTable.
        m_ListStrFeedGridColumnsHeader.AddRange(New String() { _
                                                Language.Item("PP_SiloString"), _
                                                Language.Item("PP_Status"), _
                                                Language.Item("PP_Weight"), _
                                                Language.Item("HK_ScalesAndFeedA2D"), _
                                                Language.Item("HK_ScalesAndFeedZero") _
                                                })
        ' Version 22.0 and later always read 8 silos but show all 8 only with AdvanceFeed.
        ' Otherwise 4 rows are shown; older versions keep the silo count set by the base class.
        If (m_intMemoryVersion >= Memory_Version.Memory_Version_22_0) Then
            m_intNumberOfSilos = 8
            If m_objProgramSetup.AdvanceFeed Then
                NumSiloForDisplay = 8
            Else
                NumSiloForDisplay = 4
            End If
        Else
            NumSiloForDisplay = 4
        End If
        ' The structure takes an upper bound, so passing 8 - 1 = 7 gives arrays of 8 elements.
        m_structHK = New HK_SiloStruct(m_intNumberOfSilos - 1)
        ' The record size is taken from the built structure, so it grows with the silo count.
        Me.struct_size = Utilities.sizeof(Me.m_structHK)
        m_intRecordSize = struct_size
    End Sub

    ''' <summary>
    ''' Each field is moved as one block for all silos, in the order current weight, silo weight,
    ''' step, A2D, zero, status. That order is the record layout and differs from the field order in
    ''' the structure.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        'd_inc=1
        Dim d_inc As Integer = 1

        For Counter As Integer = 0 To m_intNumberOfSilos - 1
            Utilities.ElementConverterA(Me.conv_buf, Me.m_structHK.CurrentWeight(Counter), data_direction, d_inc)
        Next

        For Counter As Integer = 0 To m_intNumberOfSilos - 1
            Utilities.ElementConverterA(Me.conv_buf, Me.m_structHK.SiloWeight(Counter), data_direction, d_inc)
        Next
        For Counter As Integer = 0 To m_intNumberOfSilos - 1
            Utilities.ElementConverterA(Me.conv_buf, Me.m_structHK.SiloStep(Counter), data_direction, d_inc)
        Next

        For Counter As Integer = 0 To m_intNumberOfSilos - 1
            Utilities.ElementConverterA(Me.conv_buf, Me.m_structHK.SiloA2D(Counter), data_direction, d_inc)
        Next
        For Counter As Integer = 0 To m_intNumberOfSilos - 1
            Utilities.ElementConverterA(Me.conv_buf, Me.m_structHK.SiloZero(Counter), data_direction, d_inc)
        Next
        For Counter As Integer = 0 To m_intNumberOfSilos - 1
            Utilities.ElementConverterA(Me.conv_buf, Me.m_structHK.SiloStatus(Counter), data_direction, d_inc)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = True
        dg_display.TheDataGrid.ColumnHeadersHeight = 27
        ' Loops over the column count set in SetRowsAndColsNum, which must not exceed the five
        ' headers.
        For l_Counter As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(l_Counter) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(l_Counter).HeaderText = m_ListStrFeedGridColumnsHeader(l_Counter)
        Next
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 5
        ' Depends on NumSiloForDisplay, so InitializeTable must run first or the grid gets no
        ' rows.
        m_intTableTotalRows = NumSiloForDisplay
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' Only the displayed silos are converted. For example, with 8 silos read and AdvanceFeed
        ' off, rows cover silos 1 to 4 only.
        For l_Counter As Integer = 0 To NumSiloForDisplay - 1
            dg_table(l_Counter, 0) = l_Counter + 1
            ' The status byte is cast to the SiloStatus enum, and its name is used as the language
            ' key for the text shown.
            dg_table(l_Counter, 1) = Language.Item(CType(m_structHK.SiloStatus(l_Counter), modConsts.SiloStatus).ToString)
            ' The weight is shown without decimals, so 12.6 becomes "13".
            dg_table(l_Counter, 2) = String.Format("{0:0}", WeightToViewNoFormat(m_structHK.SiloWeight(l_Counter)))
            dg_table(l_Counter, 3) = m_structHK.SiloA2D(l_Counter)
            dg_table(l_Counter, 4) = m_structHK.SiloZero(l_Counter)
        Next
    End Sub

    ''' <summary>
    ''' Holds parallel per-silo arrays where index n is silo n+1 in every array.
    ''' </summary>
    Private Structure HK_SiloStruct

#Region ":: PUBLIC FIELDS"

        Public SiloStatus() As Byte
        Public SiloStep() As UShort
        Public SiloA2D() As UShort
        Public SiloZero() As UShort
        Public SiloWeight() As Single
        Public CurrentWeight() As Integer
#End Region

#Region ":: CONSTRUCTOR"

        Public Sub New(ByVal TotalFeeders As Integer)
            ReDim Me.SiloStatus(TotalFeeders)
            ReDim Me.SiloWeight(TotalFeeders)
            ReDim Me.SiloA2D(TotalFeeders)
            ReDim Me.SiloZero(TotalFeeders)
            ReDim Me.CurrentWeight(TotalFeeders)
            ReDim Me.SiloStep(TotalFeeders)
        End Sub

#End Region

    End Structure
End Class
