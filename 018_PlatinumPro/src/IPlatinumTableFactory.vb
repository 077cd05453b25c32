' Declares the factory contract that builds a table from a preferences object.
Imports DalnoMex
Public Interface IPlatinumTableFactory
    Function CreateTable(ByVal TablePreferncesSet As Object) As SolnoLio.cTable
End Interface
