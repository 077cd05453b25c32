Imports DalnoMex

Public Structure RelayTestFormLayout
    Dim NumberOfRelaysRowSToDisplay As Short
    Dim NumberOfRelaysColumnsToDisplay As Short
    ''' <summary>
    ''' This value indexes the two-entry layout arrays of the relay panels, so only 0 or 1 is valid.
    ''' </summary>
    Dim ResolutionDisplay As ResolutionDisplay ' Size Referrs to Resolution Normal is 1024 - Small is 800
    Dim FirstColumn_X_Offset As Short
    Dim FirstRow_Y_Offset As Short
    Dim SpaceBetweenColumns As Short
    Dim SpaceBetweenRows As Short
End Structure
