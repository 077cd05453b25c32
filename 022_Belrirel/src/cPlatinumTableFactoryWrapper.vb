' Abstract cPlatinumTable whose subclasses must build a cTable from a preferences object through
' CreateTable.
Imports SolnoLio
Imports DalnoMex

Public MustInherit Class cPlatinumTableFactoryWrapper
    Inherits cPlatinumTable
    Implements IPlatinumTableFactory

    Public MustOverride Function CreateTable(TablePreferncesSet As Object) As cTable Implements IPlatinumTableFactory.CreateTable

End Class
