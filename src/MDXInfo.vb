''' <summary>
''' The header of an MDX file as FuncGetInfo reads it: the title, the PCM file name, the offset
''' table's base, the voice data's start and each track's start and loop addresses.
''' </summary>
Public Structure MDXInfo
    Public Title As String
    Public PcmFile As String
    Public BasePoint As Integer
    Public ToneBasePoint As Integer
    Public StartAdrs() As Integer
    Public LoopAdrs() As Integer
    Public ExPcmMode As Boolean

    ''' <summary>
    ''' Indices 0 to NumAdrs exist afterwards; the last start address is the dummy end entry.
    ''' </summary>
    Public Sub AddressInit(ByVal NumAdrs As Integer)
        ReDim StartAdrs(NumAdrs)
        ReDim LoopAdrs(NumAdrs)
    End Sub
End Structure
