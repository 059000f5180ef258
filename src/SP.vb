''' <summary>
''' The operands of a pitch LFO command, as MakeSP writes them.
''' </summary>
Public Structure SP
    Public Delay As Integer
    Public Depth As Integer
    Public Steps As Integer
    Public Type As Integer
End Structure
