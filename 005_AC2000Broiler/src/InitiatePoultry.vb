' Keeps a single Int32 initial poultry count for this table command, and moves it between the
' field and conv_buf in the direction the caller passes.
Imports SolnoLio
Imports DalnoMex
Public Class InitiatePoultry
    Inherits cEmptyTable
    Dim m_InitiatePoultry As Integer

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = Tablesi.InitiatePoultry
    End Sub

    Public Property InitPoultry() As Int32
        Get
            Return m_InitiatePoultry
        End Get
        Set(ByVal value As Int32)
            m_InitiatePoultry = value
        End Set
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Converts exactly one element, with the byte order taken from IsBigEndian.
        Utilities.ElementConverter(conv_buf, m_InitiatePoultry, data_direction, 1, IsBigEndian)
    End Sub

End Class
