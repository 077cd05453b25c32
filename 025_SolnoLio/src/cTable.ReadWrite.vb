Imports DalnoMex

''' <summary>
''' The controller side of cTable: reads and writes the table's bytes through the message assembly
''' handed in the preferences set (TablesPreferencesInitiator.CommunicationMessageAssembly). The
''' buffers keep the layout the tables use: index 0 is unused and the data starts at index 1.
''' </summary>
Partial Public MustInherit Class cTable

	''' <summary>
	''' Reads TableSize bytes of the given command from Offset into buffer. A buffer too small for
	''' the data is made one byte longer than TableSize.
	''' </summary>
	Public Overridable Function ReadData(ByRef buffer() As Byte, ByVal Primary As Byte, ByVal TableCommand As Byte, ByVal TableSize As UShort, ByVal Offset As UShort, ByVal TableVersion As TableVersion) As Boolean
		Return ReadTableBytes(buffer, Primary, TableCommand, TableSize, Offset, TableVersion)
	End Function

	''' <summary>
	''' Reads the whole table (TableSize bytes) into conv_buf.
	''' </summary>
	Public Overridable Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
		m_intControllerID = Primary
		ReDim conv_buf(m_intTotalTableDataSize)
		Return ReadTableBytes(conv_buf, Primary, m_intTableCommandID, m_intTotalTableDataSize, offset, m_enumTableVersion)
	End Function

	''' <summary>
	''' Reads bytes_to_read bytes of the table from offset into conv_buf.
	''' </summary>
	Public Overridable Function ReadData(ByVal Primary As Byte, ByVal bytes_to_read As UShort, ByVal offset As UShort) As Boolean
		m_intControllerID = Primary
		ReDim conv_buf(bytes_to_read)
		Return ReadTableBytes(conv_buf, Primary, m_intTableCommandID, bytes_to_read, offset, m_enumTableVersion)
	End Function

	Public Function ReadData(ByVal Primary As Byte) As Boolean
		Return ReadData(Primary, 0US)
	End Function

	''' <summary>
	''' The alarm tables (NetAlarm, ActiveAlarm) are read as any table is.
	''' </summary>
	Public Function ReadAlarm(ByVal Primary As Byte) As Boolean
		Return ReadData(Primary, 0US)
	End Function

	''' <summary>
	''' FarmNet's main screen read (the MainScreen tables of the 2.23, 4.0x, 2.82, RSW2 and Smart): reads
	''' the whole table and answers in Communication.ProtocolError values, 0 when the read succeeded,
	''' else the message assembly's last Nack.
	''' </summary>
	Public Function ReadMainScreen(ByVal Primary As Byte, ByVal ReloadProtocolConfig As Boolean) As Integer
		If ReadData(Primary, 0US) Then Return 0
		Return m_objTableInitSet.CommunicationMessageAssembly.GetProtocolError()
	End Function

	''' <summary>
	''' Moves the bytes read into the structure.
	''' </summary>
	Public Overloads Sub CopyData()
		CopyData(DataDirection.DATA_TO_PC)
	End Sub

	''' <summary>
	''' Sends TableSize bytes of buffer (from index 1) to the given command at Offset.
	''' </summary>
	Public Overridable Function TransmitData(ByRef buffer() As Byte, ByVal Primary As Byte, ByVal TableCommand As Byte, ByVal TableVersion As TableVersion, ByVal TableSize As UShort, ByVal Offset As UShort, ByVal DataType As Byte) As Boolean
		Return WriteTableBytes(buffer, Primary, TableCommand, TableVersion, TableSize, Offset)
	End Function

	''' <summary>
	''' Sends conv_buf, which CopyData filled from the structure, to the controller.
	''' </summary>
	Public Overridable Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
		m_intControllerID = Primery
		Return WriteTableBytes(conv_buf, Primery, m_intTableCommandID, m_enumTableVersion, m_intTotalTableDataSize, offset)
	End Function

	Public Function TransmitData(ByVal Primery As Byte) As Boolean
		Return TransmitData(Primery, 0US)
	End Function

	''' <summary>
	''' Asks the controller for the size of the table whose command is TableCmd; the answer lands in
	''' conv_buf from index 1.
	''' </summary>
	Protected Function GetCommandSize() As Boolean
		ReDim conv_buf(m_intTotalTableDataSize)
		Try
			Return m_objTableInitSet.CommunicationMessageAssembly.GetCommandSize(conv_buf, CByte(m_intControllerID), m_intTableCommandID, CUShort(m_intTotalTableDataSize), CByte(m_enumTableVersion))
		Catch ex As Exception
			WriteErrorToFile("cTable", "GetCommandSize", m_intControllerID, m_intTableCommandID, ex.ToString)
			Return False
		End Try
	End Function

	''' <summary>
	''' Reads the table in the protocol's blocks (MessageAssembly.GetBlocksData); each block lands in
	''' buffer after the ones before it.
	''' </summary>
	Private Function ReadTableBytes(ByRef buffer() As Byte, ByVal Primary As Byte, ByVal TableCommand As Short, ByVal TableSize As UShort, ByVal Offset As UShort, ByVal TableVersion As TableVersion) As Boolean
		If buffer Is Nothing OrElse buffer.Length < TableSize + 1 Then ReDim Preserve buffer(TableSize)
		Try
			Dim objMessageAssembly As Object = m_objTableInitSet.CommunicationMessageAssembly
			For Each objBlock As Object In BlocksOf(objMessageAssembly, TableSize)
				Dim bytBlock(objBlock.BlockSize) As Byte
				If Not objMessageAssembly.ReadMainScreen(bytBlock, Primary, TableCommand, CUShort(objBlock.BlockSize), CUShort(Offset + objBlock.BlockOffset), CByte(TableVersion)) Then Return False
				Array.Copy(bytBlock, 0, buffer, 1 + objBlock.BlockOffset, objBlock.BlockSize)
			Next
			Return True
		Catch ex As Exception
			WriteErrorToFile("cTable", "ReadData", Primary, TableCommand, ex.ToString)
			Return False
		End Try
	End Function

	''' <summary>
	''' The blocks of a table of TableSize bytes: a copy of the message assembly's one list, taken
	''' under its lock, so that reads on other threads (hot keys, relay test) do not change it.
	''' </summary>
	Private Shared Function BlocksOf(ByVal objMessageAssembly As Object, ByVal TableSize As Integer) As Object
		SyncLock objMessageAssembly
			Return objMessageAssembly.GetBlocksData(TableSize).ToArray()
		End SyncLock
	End Function

	''' <summary>
	''' Writes the table (buffer from index 1) in the same blocks through the protocol object. In
	''' the write off-line mode (IsWriteOffLineMode of the preferences set) the buffer goes to the
	''' table's off-line file instead.
	''' </summary>
	Private Function WriteTableBytes(ByRef buffer() As Byte, ByVal Primary As Byte, ByVal TableCommand As Short, ByVal TableVersion As TableVersion, ByVal TableSize As Integer, ByVal Offset As UShort) As Boolean
		Try
			If m_objTableInitSet.IsWriteOffLineMode Then
				BytesToHex(buffer, TableCommand)
				Return True
			End If
			Dim objMessageAssembly As Object = m_objTableInitSet.CommunicationMessageAssembly
			Dim objBlocks As Object = BlocksOf(objMessageAssembly, TableSize)
			For Each objBlock As Object In objBlocks
				Dim bytBlock(objBlock.BlockSize - 1) As Byte
				Array.Copy(buffer, 1 + objBlock.BlockOffset, bytBlock, 0, objBlock.BlockSize)
				If Not objMessageAssembly.ProtocolObj.TransmitMessage(bytBlock, Primary, TableCommand, CUShort(objBlock.BlockSize), Offset + objBlock.BlockOffset, CByte(TableVersion)) Then Return False
			Next
			' A table with no size writes nothing: that is no send.
			Return objBlocks.Length > 0
		Catch ex As Exception
			WriteErrorToFile("cTable", "TransmitData", Primary, TableCommand, ex.ToString)
			Return False
		End Try
	End Function

End Class
