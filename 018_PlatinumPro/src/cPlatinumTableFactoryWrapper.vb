''' <summary>
''' all empty platinum pro table should be as this type
''' this class give Tables manager the adpter between all platinum pro table and rotem tabele class
''' </summary>
Public MustInherit Class cPlatinumTableFactoryWrapper
    Inherits cPlatinumProTable
    Implements IPlatinumTableFactory

    ''' <summary>
    ''' Tables manager uses this to build the concrete SolnoLio table for a given
    ''' preferences set.
    ''' </summary>
    Public MustOverride Function CreateTable(TablePreferncesSet As Object) As SolnoLio.cTable Implements IPlatinumTableFactory.CreateTable

End Class
