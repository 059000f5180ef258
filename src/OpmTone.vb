''' <summary>
''' One OPM voice as FuncGetTone reads it from a 27-byte block; the arrays hold operators 0 to 3.
''' </summary>
Public Structure OpmTone
    Public number As Byte
    Public FB As Byte
    Public CON As Byte
    Public OM As Byte
    Public DT1() As Byte
    Public MUL() As Byte
    Public TL() As Byte
    Public KS() As Byte
    Public AR() As Byte
    Public AME() As Byte
    Public DR() As Byte
    Public DT2() As Byte
    Public SR() As Byte
    Public SL() As Byte
    Public RR() As Byte

    Public Sub Initialize()
        ReDim DT1(3)
        ReDim MUL(3)
        ReDim TL(3)
        ReDim KS(3)
        ReDim AR(3)
        ReDim AME(3)
        ReDim DR(3)
        ReDim DT2(3)
        ReDim SR(3)
        ReDim SL(3)
        ReDim RR(3)
    End Sub
End Structure
