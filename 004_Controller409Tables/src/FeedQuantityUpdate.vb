' Holds one Single per silo for table command 128 and packs the values into the conversion buffer
' only when sending, so a read leaves them untouched. SetNumberOfSilos should run before any
' indexing so the array length matches the silo count.
Imports Ralsator.cConstants
Imports DalnoMex.Utilities

Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

Public Class FeedQuantityUpdate
    Inherits SolnoLio.cEmptyTable

    Private m_intArrayFeedQuantityUpdate() As Single

    Public Sub New()
        Me.m_intTableCommandID = 128
        ' Two elements, indexes 0 and 1, until SetNumberOfSilos resizes the array.
        ReDim m_intArrayFeedQuantityUpdate(1)
    End Sub
    Default Public Property Quantity(ByVal index As Integer) As Single
        Get
            Return Me.m_intArrayFeedQuantityUpdate(index)
        End Get
        Set(ByVal value As Single)
            Me.m_intArrayFeedQuantityUpdate(index) = value
        End Set
    End Property

    Public WriteOnly Property SetNumberOfSilos As Integer
        Set(value As Integer)
            ' ReDim without Preserve clears every quantity. A value of 4 gives indexes 0–3, and 0
            ' gives an empty array.
            ReDim m_intArrayFeedQuantityUpdate(value - 1)
        End Set
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim index As Integer

        If data_direction = DalnoMex.DataDirection.READ_DATA Then
            'we do not read this table (only updates)
            Exit Sub
        End If

        index = 1
        For k As Integer = 0 To m_intArrayFeedQuantityUpdate.Length - 1
            ElementConverterA(conv_buf, m_intArrayFeedQuantityUpdate(k), data_direction, index)
        Next
    End Sub

End Class
