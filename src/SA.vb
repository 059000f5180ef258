''' <summary>
''' The operands of an amplitude LFO command, as MakeSA writes them.
''' </summary>
Public Structure SA
    Public Delay As Integer
    Public Depth As Integer
    Public Steps As Integer
    Public Type As Integer
End Structure
