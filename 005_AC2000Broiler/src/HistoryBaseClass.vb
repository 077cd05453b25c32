''' <summary>
''' Base of the AC2000 history tables. The AC2000 history buffer is read in blocks the way the
''' Platinum history buffer is (record size, buffer size in bytes, spin over the buffer), so the
''' AC2000 tables take SolnoLio's cPlatinumHistoryBaseClass under the name they use.
''' </summary>
Public MustInherit Class HistoryBaseClass
    Inherits cPlatinumHistoryBaseClass

End Class
