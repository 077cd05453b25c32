' Holds analog-sensor assignment bytes and shows them as a grid of input number and sensor, with
' 11 rows per card for one or two analog input cards. InitializeTable builds a collection mapping
' each enum name to its Language text and sizes the array and counters for the card count.
' PrepareGridForDisplay fills each row's combo list from its card's sensor list.
' ConvertDataFromStructureToDataTable looks each byte's name up in the same collection. CopyData
' moves every element of the array, so the length set in InitializeTable decides how much is
' transferred.
Imports SolnoLio.cPlatinumTable
Imports DalnoMex
Imports System.Collections.ObjectModel
Imports Ralsator.modConsts

Public Class AnalogSensors

	Inherits cPlatinumTable

  Protected ARRAY_SIZE As Short = 12
  ''' <summary>
  ''' Starts as 12 bytes, 0 to 11; row i shows element i+1, so element 0 is never shown.
  ''' </summary>
  Protected analog_sensors(ARRAY_SIZE - 1) As Byte
	Protected NOF_SENSORS As Short = 14

  Protected m_strListSensorsNames As New Collection

	''' <summary>
	''' A name's position in this list is its combo index, and GetSensorCode maps it back to a code,
	''' so reordering changes the mapping; index 5 is CO2.
	''' </summary>
	Protected CARD_1_SENORS() As String = {AnalogSensorsCodes.NONE.ToString, AnalogSensorsCodes.DO_N0.ToString, _
																				AnalogSensorsCodes.DO_N1.ToString, _
																				AnalogSensorsCodes.DO_N2.ToString, AnalogSensorsCodes.DO_N3.ToString, AnalogSensorsCodes.CO2.ToString, _
																				AnalogSensorsCodes.NH3.ToString, AnalogSensorsCodes.Passive_1.ToString, _
																				AnalogSensorsCodes.Passive_2.ToString, AnalogSensorsCodes.Passive_3.ToString, AnalogSensorsCodes.CurrentInput_0.ToString, _
																				AnalogSensorsCodes.CurrentInput_1.ToString, AnalogSensorsCodes.CurrentInput_2.ToString, _
																				AnalogSensorsCodes.CurrentInput_3.ToString, AnalogSensorsCodes.CurrentInput_4.ToString, _
																				AnalogSensorsCodes.CurrentInput_5.ToString, AnalogSensorsCodes.Pressure_0.ToString, _
																				AnalogSensorsCodes.Pressure_1.ToString}
	''' <summary>
	''' Used for rows 11 and up when there are two cards; index 1 is CurrentInput_6.
	''' </summary>
	Protected CARD_2_SENORS() As String = {AnalogSensorsCodes.NONE.ToString, _
										 AnalogSensorsCodes.CurrentInput_6.ToString, AnalogSensorsCodes.CurrentInput_7.ToString, AnalogSensorsCodes.CurrentInput_8.ToString, _
										 AnalogSensorsCodes.CurrentInput_9.ToString, AnalogSensorsCodes.CurrentInput_10.ToString, AnalogSensorsCodes.CurrentInput_11.ToString, _
										 AnalogSensorsCodes.CurrentInput_12.ToString, AnalogSensorsCodes.CurrentInput_13.ToString, AnalogSensorsCodes.Pressure_3.ToString, _
										 AnalogSensorsCodes.CurrentInput_0.ToString, AnalogSensorsCodes.CurrentInput_1.ToString, AnalogSensorsCodes.CurrentInput_2.ToString, _
										 AnalogSensorsCodes.CurrentInput_3.ToString, AnalogSensorsCodes.CurrentInput_4.ToString, AnalogSensorsCodes.CurrentInput_5.ToString, _
										 AnalogSensorsCodes.Pressure_0.ToString, AnalogSensorsCodes.Pressure_1.ToString}

  Public Sub New()
    m_intTableCommandID = 51
  End Sub

  Default Public ReadOnly Property Sensor(ByVal index As Integer) As Byte
    Get
      Return analog_sensors(index)
    End Get
  End Property

  Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
    MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    Dim anlg_sensor As AnalogSensorsCodes

    ' Cleared first because a Collection key must be unique, and adding an existing key throws.
    m_strListSensorsNames.Clear()
    For anlg_sensor = 0 To 26
      m_strListSensorsNames.Add(Language("AnalogSensor_" & anlg_sensor.ToString), anlg_sensor.ToString)
    Next

    ' With two cards, the counters become 23 and 24 and the array is re-created as 23 zeroed
    ' elements, 0 to 22, for 22 rows. The +3 below then gives 26 and 27, or 17 and 15 with one
    ' card, and does not resize the array.
    If _NofAnalogInputCards = 2 Then
      NOF_SENSORS += CShort(9)
      ARRAY_SIZE *= CShort(2)
      ReDim analog_sensors(NOF_SENSORS - 1)
    End If

    NOF_SENSORS += CShort(3)
    ARRAY_SIZE += CShort(3)
    _ShowColumnsHeader = True
    m_strTableName = "TableName_AnalogSensors"

  End Sub

  Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
    Dim ArrayIndex As Integer
    Dim conv_buf_index As Integer = 1

    ' Walks every element from 0; the same conv_buf_index variable, starting at 1, goes to each
    ' call, and this loop never changes it itself.
    For ArrayIndex = 1 To analog_sensors.Length
      Utilities.ElementConverterA(conv_buf, analog_sensors(ArrayIndex - 1), data_direction, conv_buf_index)
    Next
  End Sub

  Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

    Dim strSensorsList As String()
    Dim index2 As Short = 0
    Dim index As Integer
    Dim i As Integer = 11

    dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter

    dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_In").ToString
    dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Analog_Input").ToString
    dg_display.TheDataGrid.Columns(0).ReadOnly = True
    dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell

    ' Rows 0 to 10 belong to card 1 and list its 18 sensors by their Language text.
    For index = 0 To 10
      For index2 = 0 To CARD_1_SENORS.Length - 1
        dg_display.ComboCellList(index, 1) = m_strListSensorsNames(CARD_1_SENORS(index2))
      Next
    Next

    If _NofAnalogInputCards = 2 Then
			For index = 11 To m_intTableTotalRows - 1
				For index2 = 0 To CARD_2_SENORS.Length - 1
					dg_display.ComboCellList(index, 1) = m_strListSensorsNames(CARD_2_SENORS(index2))
				Next
			Next
		End If

    Return True
  End Function


	Public Overrides Sub SetRowsAndColsNum()
    m_intTableTotalRows = 11
    m_intTableTotalColumns = 2

    If _NofAnalogInputCards = 2 Then
      m_intTableTotalRows *= 2
    End If
  End Sub

	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		Dim i As Integer
		Dim sensor_code As AnalogSensorsCodes

		For i = 0 To m_intTableTotalRows - 1
			dg_table.AddData(i + 1, i, 0)
			' The byte is cast to the enum, and its enum name is the key into the name collection.
			sensor_code = CType(analog_sensors(i + 1), AnalogSensorsCodes)
            dg_table.AddData(m_strListSensorsNames(System.Enum.GetName(sensor_code.GetType, sensor_code)), i, 1)
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

    Private Function GetSensorCode(ByVal rowIndex As Integer, ByVal comboindex As Integer) As AnalogSensorsCodes
        Dim sensor_code As AnalogSensorsCodes
        Dim key As String

        ' Rows 0 to 10 use card 1's list and later rows card 2's; row 15 with combo index 9 gives
        ' Pressure_3.
        If rowIndex <= 10 Then
            key = CARD_1_SENORS(comboindex)
        Else
            key = CARD_2_SENORS(comboindex)
        End If
        sensor_code = [Enum].Parse(sensor_code.GetType, key)
        Return sensor_code
    End Function

End Class
