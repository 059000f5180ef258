''' <summary>
''' Converts an MDX file into MML text in TextBox1. The whole file is read into a byte array, and
''' FuncGetInfo parses the title, the PCM file name, the offset table and the loop points into an
''' MDXInfo. FuncGetTone then cuts the voice area into 27-byte OpmTone records, and SubOutputHeader,
''' SubOutputTone and Bin2MML append the header directives, the voice blocks and one MML block per
''' track, in that order. The check boxes and ComboBox1 set output options and are read again on
''' every conversion; their states, the window bounds and the text box font and colours persist
''' through My.Settings. ToolStripStatusLabel1 shows progress and, after a successful conversion,
''' holds the path that Reload converts again.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Inverts all eight bits, the same as Not on a Byte. FuncGetInfo and Bin2MML apply it to both
    ''' bytes of a negative 16-bit value before rebuilding its magnitude; for example &amp;HFF,
    ''' &amp;HF0 become &amp;H00, &amp;H0F.
    ''' </summary>
    Private Function FuncRevBit(ByVal number As Byte) As Byte
        FuncRevBit = number Xor &HFF
    End Function

    ''' <summary>
    ''' Joins two bytes big-endian, high byte first, into a value from 0 to 65535; with Signed set
    ''' the pair is read as two's complement instead. Unsigned example: &amp;H01, &amp;H2C gives 256
    ''' * 1 + 44 = 300.
    ''' </summary>
    Private Function FuncByte2Word(ByVal BigByte As Byte, ByVal SmallByte As Byte, Optional ByVal Signed As Boolean = False) As Integer
        If Signed Then
            ' For a negative pair the magnitude is the bit-inverted word plus one: &HFF, &HFE
            ' inverts to 0 and 1, which gives -(0 + 1 + 1) = -2.
            If BigByte >= 128 Then
                BigByte = Not BigByte
                SmallByte = Not SmallByte
                FuncByte2Word = -(256 * BigByte + SmallByte + 1)
            Else
                ' With the sign bit already clear, the mask changes nothing, so this is the plain
                ' value from 0 to 32767.
                FuncByte2Word = 256 * (&H7F And BigByte) + SmallByte
            End If
        Else
            FuncByte2Word = 256 * BigByte + SmallByte
        End If
    End Function

    ''' <summary>
    ''' Turns an MDX key code into an MML note with an absolute octave, such as "o4c". With CMode it
    ''' gives "n" and the number left after removing the &amp;H80 offset, with no note name and no
    ''' shift by 3.
    ''' </summary>
    Private Function FuncKeyCode2Note(ByVal MdxKeyCode As Byte, Optional ByVal CMode As Boolean = False) As String
        Dim CmdDoremi As Byte
        Dim NumOctave As Byte

        'キーコードが板を表さない場合は、強制的に板の数字に製造する
        MdxKeyCode -= CByte(128)


        If CMode = False Then

            ' The shift by 3 before dividing moves the octave boundary. Key code &H80 becomes 0,
            ' then 3, which is octave 0 and index 3, giving "o0d+". Key code &HDF becomes 95, then
            ' 98, which is octave 8 and index 2, giving "o8d".
            MdxKeyCode += CByte(3)

            NumOctave = MdxKeyCode \ CByte(12)
            CmdDoremi = MdxKeyCode Mod CByte(12)

            ' Choose is one-based, so the remainder 0 to 11 is raised by one to pick among the
            ' twelve names.
            FuncKeyCode2Note = "o" & NumOctave & Choose(CmdDoremi + 1, "c", "c+", "d", "d+", "e", "f", "f+", "g", "g+", "a", "a+", "b")

        ElseIf CMode = True Then

            FuncKeyCode2Note = "n" & CStr(MdxKeyCode)

        End If

    End Function

    ''' <summary>
    ''' Uses the same mapping as FuncKeyCode2Note but drops the octave, for notes whose octave
    ''' Bin2MML has already written as relative &lt; or &gt; marks. With CMode it returns only the
    ''' number, without the "n" prefix.
    ''' </summary>
    Private Function FuncKeyCode2NoteOnly(ByVal MdxKeyCode As Byte, Optional ByVal CMode As Boolean = False) As String
        Dim CmdDoremi As Byte

        'キーコードが音名を表さない場合は、強制的に音名に製造する
        MdxKeyCode -= CByte(128)

        If CMode = False Then

            MdxKeyCode += CByte(3)

            CmdDoremi = MdxKeyCode Mod CByte(12)

            FuncKeyCode2NoteOnly = CStr(Choose(CmdDoremi + 1, "c", "c+", "d", "d+", "e", "f", "f+", "g", "g+", "a", "a+", "b"))

        ElseIf CMode = True Then

            FuncKeyCode2NoteOnly = CStr(MdxKeyCode)

        End If

    End Function

    ''' <summary>
    ''' Returns only the octave part of the FuncKeyCode2Note arithmetic. For the note range &amp;H80
    ''' to &amp;HDF the result lies between 0 and 8, which is why Bin2MML can use 255 as a "no
    ''' octave yet" marker and test it with &gt; 10.
    ''' </summary>
    Private Function FuncKeyCode2Octave(ByVal MdxKeyCode As Byte) As Byte
        MdxKeyCode -= CByte(128)

        MdxKeyCode += CByte(3)
        FuncKeyCode2Octave = MdxKeyCode \ CByte(12)
    End Function

    ''' <summary>
    ''' Right-aligns a byte in three columns so the voice parameter tables line up: 5 becomes "  5",
    ''' 42 becomes " 42" and 125 stays "125".
    ''' </summary>
    Private Function FuncStrNum2(ByVal num As Byte) As String
        If num > 99 Then
            FuncStrNum2 = CStr(num)
        ElseIf num > 9 Then
            FuncStrNum2 = " " & CStr(num)
        Else
            FuncStrNum2 = "  " & CStr(num)
        End If
    End Function

    ''' <summary>
    ''' Maps a duration in clocks to an MML length, with 48 written as "4" and 192 as "1"; each dot
    ''' adds half of the previous part and ^ joins lengths. For example, 72 is 48 + 24, giving "4.",
    ''' and 60 is 48 + 12, giving "4^16". Any count not in the table, and every count when ClockFlag
    ''' is set, is written as "#" plus the clock number.
    ''' </summary>
    Private Function FuncToneLength(ByVal Length As Integer, Optional ByVal ClockFlag As Boolean = False) As String
        If ClockFlag = True Then
            FuncToneLength = "#" & CStr(Length)
        Else
            Select Case Length
                Case 12
                    FuncToneLength = "16"
                Case 18
                    FuncToneLength = "16."
                Case 21
                    FuncToneLength = "16.."
                Case 24
                    FuncToneLength = "8"
                Case 36
                    FuncToneLength = "8."
                Case 42
                    FuncToneLength = "8.."
                Case 45
                    FuncToneLength = "8..."
                Case 48
                    FuncToneLength = "4"
                Case 60
                    FuncToneLength = "4^16"
                Case 72
                    FuncToneLength = "4."
                Case 84
                    FuncToneLength = "4.."
                Case 90
                    FuncToneLength = "4..."
                Case 93
                    FuncToneLength = "4...."
                Case 96
                    FuncToneLength = "2"
                Case 108
                    FuncToneLength = "2^16"
                Case 120
                    FuncToneLength = "2^8"
                Case 144
                    FuncToneLength = "2."
                Case 168
                    FuncToneLength = "2.."
                Case 180
                    FuncToneLength = "2..."
                Case 186
                    FuncToneLength = "2...."
                Case 189
                    FuncToneLength = "2....."
                Case 192
                    FuncToneLength = "1"
                Case 204
                    FuncToneLength = "1^16"
                Case 216
                    FuncToneLength = "1^8"
                Case 240
                    FuncToneLength = "1^4"
                Case Else
                    FuncToneLength = "#" & CStr(Length)
            End Select
        End If
    End Function

    ''' <summary>
    ''' With Mode set, maps a volume of 0 to 15 onto the table, from 85 for 0 up to 125 for 15. That
    ''' is the range SubOutputHeader announces with #VOLMIN 85 and #VOLMAX 125. A num outside 0 to
    ''' 15 matches no case and leaves the default 0. Without Mode the value passes through
    ''' unchanged.
    ''' </summary>
    Private Function FuncVolume(ByVal num As Byte, Optional ByVal Mode As Boolean = False, Optional ByVal Add As Single = 0) As Integer
        If Mode = True Then
            Select Case num
                Case 15
                    FuncVolume = 125
                Case 14
                    FuncVolume = 122
                Case 13
                    FuncVolume = 119
                Case 12
                    FuncVolume = 117
                Case 11
                    FuncVolume = 114
                Case 10
                    FuncVolume = 111
                Case 9
                    FuncVolume = 109
                Case 8
                    FuncVolume = 106
                Case 7
                    FuncVolume = 103
                Case 6
                    FuncVolume = 101
                Case 5
                    FuncVolume = 98
                Case 4
                    FuncVolume = 95
                Case 3
                    FuncVolume = 93
                Case 2
                    FuncVolume = 90
                Case 1
                    FuncVolume = 87
                Case 0
                    FuncVolume = 85
            End Select
            If FuncVolume > 127 Then FuncVolume = 127
            If FuncVolume < 0 Then FuncVolume = 0
        Else
            FuncVolume = num
        End If
    End Function

    ''' <summary>
    ''' When CapitalRevFlag is set, swaps the case of ASCII letters one character at a time,
    ''' matching the #CAPITAL_REV line that SubOutputHeader writes for the same check box. Other
    ''' characters pass through, so "v-2" becomes "V-2" and "L" becomes "l". Without the flag the
    ''' string is returned as is.
    ''' </summary>
    Private Function CapitalRev(ByVal str As String, ByVal CapitalRevFlag As Boolean) As String
        Dim i As Integer
        Dim Moji As String
        CapitalRev = ""
        If CapitalRevFlag = True Then
            For i = 1 To Len(str)
                Moji = Mid(str, i, 1)
                Select Case Asc(Moji)
                    Case &H41 To &H5A
                        CapitalRev = CapitalRev & Chr(Asc(Moji) + &H20)
                    Case &H61 To &H7A
                        CapitalRev = CapitalRev & Chr(Asc(Moji) - &H20)
                    Case Else
                        CapitalRev = CapitalRev & Moji
                End Select
            Next
        Else
            CapitalRev = str
        End If
    End Function

    ''' <summary>
    ''' Converts a TimerB byte into a tempo using the constants 4000 and 48; a larger byte shortens
    ''' the period and raises the result. Example for 200: 1024 * 56 / 4000 * 48 = 688.128, and
    ''' 60000 / 688.128 rounds to 87.
    ''' </summary>
    Private Function FuncTimerB2BPM(ByVal TimerB As Byte) As Integer
        Const Timer As Double = 4000
        Const One_Oct_Step As Integer = 48
        FuncTimerB2BPM = CInt(60000 / (1024 * (256 - TimerB) / Timer * One_Oct_Step))
    End Function

    ''' <summary>
    ''' Looks ahead from intPointer for a tie. It skips commands by their parameter lengths and
    ''' returns True on the first &amp;HF7, or False as soon as it reaches a rest, a note or
    ''' &amp;HF1. Bin2MML calls it to decide whether a legato group stays open after the current
    ''' note or rest.
    ''' </summary>
    Private Function IsTie(ByVal intPointer As Integer, ByRef MdxBin() As Byte) As Boolean
        Do
            Select Case MdxBin(intPointer)
                Case &HF7
                    Return True
                Case &H0 To &H7F
                    Return False
                Case &H80 To &HDF
                    Return False
                Case &HF1
                    Return False
                ' These three commands take one parameter byte when it is &H80 or &H81 and five
                ' otherwise, the same lengths Bin2MML consumes for them.
                Case &HEC, &HEB, &HEA
                    Select Case MdxBin(intPointer + 1)
                        Case &H80, &H81
                            intPointer += 1
                        Case Else
                            intPointer += 5
                    End Select
                ' No parameter bytes; the shared increment at the bottom moves past the command
                ' itself. Bytes that match no case are stepped over the same way.
                Case &HFA, &HF9, &HEE, &HE8
                ' One parameter byte each.
                Case &HFF, &HFD, &HFC, &HFB, &HF8, &HF0, &HEF, &HED, &HE9
                    intPointer += 1
                ' Two parameter bytes each.
                Case &HFE, &HF6, &HF5, &HF4, &HF3, &HF2, &HE7
                    intPointer += 2
            End Select
            intPointer += 1
        Loop
    End Function

    ''' <summary>
    ''' Reports whether the byte at intPointer is one of the relative volume commands, &amp;HF9 or
    ''' &amp;HFA.
    ''' </summary>
    Private Function IsRelativeVolume(ByVal intPointer As Integer, ByRef MdxBin() As Byte) As Boolean
        Select Case MdxBin(intPointer)
            Case &HF9, &HFA
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Reads the whole file into ByteCode and returns True; a read failure surfaces as the
    ''' exception from ReadAllBytes rather than as a False result.
    ''' </summary>
    Private Function FuncBinaryLoad(ByVal FileName As String, ByRef ByteCode() As Byte) As Boolean
        ByteCode = System.IO.File.ReadAllBytes(FileName)
        Return True
    End Function


    ''' <summary>
    ''' Lets the user pick an MDX file and converts it; cancelling the dialog leaves the current
    ''' output untouched.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        Dim ofd As New OpenFileDialog()

        'はじめのファイル名を指定する
        'はじめに「ファイル名」で表示される文字列を指定する
        ofd.FileName = ""
        '[ファイルの種類]に表示されるフィルタを指定する
        '指定しないとすべてのファイルが表示される
        ofd.Filter = "MDX file (*.mdx)|*.mdx"
        '[ファイルの種類]ではじめに選択されるものを指定する
        ofd.FilterIndex = 1
        'タイトルを設定する
        ofd.Title = "Select MDX File"
        '前回のフォルダを記憶する機能を無効にする
        'デフォルトでFalse
        ofd.RestoreDirectory = True

        'ダイアログを表示する
        If ofd.ShowDialog() = DialogResult.OK Then
            Convert(ofd.FileName)
        End If

        ofd = Nothing

    End Sub

    ''' <summary>
    ''' Loads and converts one file. On success the path goes into ToolStripStatusLabel1, where
    ''' Reload and the File menu look for it, and with CheckBox8 checked the whole output is copied
    ''' to the clipboard. When FuncConvertMain reports failure the label is cleared, which hides
    ''' Reload.
    ''' </summary>
    Private Function Convert(ByVal Filename As String) As Boolean

        ' This one-element array is replaced through ByRef by the array FuncBinaryLoad reads.
        Dim MdxBin(0) As Byte

        Convert = False

        If FuncBinaryLoad(Filename, MdxBin) = True Then
            If FuncConvertMain(MdxBin) = False Then
                ToolStripStatusLabel1.Text = ""
                Return False
            Else
                ToolStripStatusLabel1.Text = Filename
                If CheckBox8.Checked = True Then
                    Clipboard.SetText(TextBox1.Text)
                End If
                Return True
            End If
        End If

    End Function
    ''' <summary>
    ''' Rebuilds TextBox1 from empty. The info is parsed first because FuncGetTone and Bin2MML need
    ''' its offsets; then the voices are read, and the header, the voice blocks and the tracks are
    ''' appended. DoEvents after each status change lets the label repaint while the conversion
    ''' holds the UI thread.
    ''' </summary>
    Private Function FuncConvertMain(ByRef MdxBin() As Byte) As Boolean

        Dim i As Integer
        TextBox1.Text = ""


        ToolStripStatusLabel1.Text = "一般情報取得中..."
        System.Windows.Forms.Application.DoEvents()

        Dim Info As MDXInfo = FuncGetInfo(MdxBin)


        ToolStripStatusLabel1.Text = "音色情報取得中..."
        System.Windows.Forms.Application.DoEvents()

        Dim tone() As OpmTone = FuncGetTone(MdxBin, Info)

        ToolStripStatusLabel1.Text = "ヘッダ出力中..."
        System.Windows.Forms.Application.DoEvents()

        SubOutputHeader(Info)

        ToolStripStatusLabel1.Text = "音色データ出力中..."
        System.Windows.Forms.Application.DoEvents()

        SubOutputTone(tone)

        'オシレータのトラックは含まない
        For i = 1 To UBound(Info.StartAdrs) - 1
            ' Index 0 of StartAdrs is the voice area offset, so tracks start at 1. Bin2MML reads
            ' the next entry as each track's end, so the loop stops one short of the upper bound;
            ' with ten stored offsets the tracks are 1 to 9.
            ToolStripStatusLabel1.Text = "トラック解析中...(" & i & "/" & UBound(Info.StartAdrs) - 1 & ")"
            System.Windows.Forms.Application.DoEvents()
            TextBox1.Text = TextBox1.Text & Bin2MML(MdxBin, Info, i) & vbCrLf
        Next

        Return True

    End Function

    ''' <summary>
    ''' Parses the header. The title runs up to the bytes CR, LF, &amp;H1A, and the PCM file name
    ''' follows it and ends at a zero byte. The byte after that zero is BasePoint, where a table of
    ''' big-endian offsets relative to BasePoint begins; the first offset points at the voice data
    ''' and the rest at the tracks. Each track's loop target is then decoded from its trailing
    ''' &amp;HF1 command.
    ''' </summary>
    Private Function FuncGetInfo(ByRef MDXBin() As Byte) As MDXInfo
        '-----------------------------------------------------------------------
        '   MDXBinを解析し、ヘッダ情報を読み込み表に書き出す
        '   解析したデータは、MDXInfoに格納する
        '       GCC ver 2.6ベース
        '-----------------------------------------------------------------------

        Dim i, j, TitleEnd, FileEnd As Integer
        Dim Moji As String


        'タイトルを調べ日本語がある場合は文字コードを文字にする
        Moji = ""
        ' TitleEnd stops on the CR of the first CR, LF, &H1A sequence; the title is every byte
        ' before it.
        For TitleEnd = LBound(MDXBin) To UBound(MDXBin)
            If MDXBin(TitleEnd) = &HD Then
                If MDXBin(TitleEnd + 1) = &HA Then
                    If MDXBin(TitleEnd + 2) = 26 Then
                        Exit For
                    End If
                End If
            End If
        Next

        For i = 0 To TitleEnd - 1
            Select Case MDXBin(i)
                ' A byte in these ranges is taken as the lead byte of a two-byte character. The
                ' pair is joined into one code for Chr, and the extra increment makes the For loop
                ' skip the trail byte.
                Case &H81 To &H9F, &HE0 To &HFC    '日本語
                    Moji = Moji & Chr(FuncByte2Word(MDXBin(i), MDXBin(i + 1)))
                    i = i + 1
                Case Else
                    Moji = Moji & Chr(MDXBin(i))
            End Select
        Next

        '構造体へ取り込み
        FuncGetInfo.Title = Moji

        'PcmFileを調べ日本語がある場合は文字コードを文字にする
        i = TitleEnd + 3
        Moji = ""

        ' The name starts right after the CR, LF, &H1A bytes and ends at the first zero byte; for
        ' an empty name FileEnd equals i and the next loop does not run.
        For FileEnd = i To UBound(MDXBin)
            If MDXBin(FileEnd) = 0 Then
                Exit For
            End If
        Next

        For j = i To FileEnd - 1
            Select Case MDXBin(j)
                Case &H81 To &H9F, &HE0 To &HFC    '日本語
                    Moji = Moji & Chr(FuncByte2Word(MDXBin(j), MDXBin(j + 1)))
                    j = j + 1
                Case Else
                    Moji = Moji & Chr(MDXBin(j))
            End Select
        Next

        '構造体へ取り込み
        FuncGetInfo.PcmFile = Moji

        ' After that loop j normally equals FileEnd, the zero terminator, so both i and BasePoint
        ' point at the byte after it.
        i = j + 1

        FuncGetInfo.BasePoint = j + 1

        'トーン情報のオフセットアドレス
        FuncGetInfo.ToneBasePoint = FuncByte2Word(MDXBin(i), MDXBin(i + 1)) + i

        ' The code selects the table size by the low byte of the second offset word: &H14 (20)
        ' gives ten two-byte entries and &H22 (34) gives seventeen. Entry 0 is the same word that
        ' ToneBasePoint was built from.
        Select Case MDXBin(FuncGetInfo.BasePoint + 3)
            Case &H14
                ' Entry 10 receives a copy of the voice offset, so Bin2MML has an end bound for
                ' track 9: that track's decoding may run up to where the voice data begins.
                FuncGetInfo.AddressInit(10)
                For j = 0 To 9
                    FuncGetInfo.StartAdrs(j) = FuncByte2Word(MDXBin(i + (2 * j)), MDXBin(i + (2 * j) + 1)) + i
                Next
                'ダミートラックの開始アドレス
                FuncGetInfo.StartAdrs(10) = FuncGetInfo.StartAdrs(0)
            Case &H22
                ' As with ten entries, entry 17 repeats the voice offset and serves as the end
                ' bound of track 16.
                FuncGetInfo.AddressInit(17)
                For j = 0 To 16
                    'オフセットアドレス
                    FuncGetInfo.StartAdrs(j) = FuncByte2Word(MDXBin(i + (2 * j)), MDXBin(i + (2 * j) + 1)) + i
                Next
                'ダミートラックの開始アドレス
                FuncGetInfo.StartAdrs(17) = FuncGetInfo.StartAdrs(0)
        End Select

        'モード
        If MDXBin(FuncGetInfo.StartAdrs(1)) = &HE8 Then
            ' Set when track 1 opens with &HE8, a one-byte command that Bin2MML passes over
            ' without output.
            FuncGetInfo.ExPcmMode = True
        Else
            FuncGetInfo.ExPcmMode = False
        End If

        'ループ要素の計算
        For j = 1 To UBound(FuncGetInfo.StartAdrs) - 1
            '　ループ要素が存在する場合
            If MDXBin(FuncGetInfo.StartAdrs(j + 1) - 3) = &HF1 Then
                ' The three bytes before the next track's start hold &HF1 and a negative offset.
                ' Inverting both bytes and adding one gives its magnitude, so F1 FF F0 gives 15 +
                ' 1 = 16. The loop target is the next track's start minus 16, the same as adding
                ' the signed value -16.
                FuncGetInfo.LoopAdrs(j) = FuncGetInfo.StartAdrs(j + 1) - FuncByte2Word(FuncRevBit(MDXBin(FuncGetInfo.StartAdrs(j + 1) - 2)), FuncRevBit(MDXBin(FuncGetInfo.StartAdrs(j + 1) - 1))) - 1
            End If
        Next

        Return FuncGetInfo

    End Function
    ''' <summary>
    ''' Walks the voice area in 27-byte records from ToneBasePoint, stopping when fewer than 27
    ''' bytes remain, and unpacks each record into an OpmTone. Packed bytes are split with integer
    ''' division and masks; for example &amp;H3A (58) gives FB = 58 \ 8 = 7 and CON = 58 Mod 8 = 2.
    ''' If no full record fits, the single default element from the declaration is returned.
    ''' </summary>
    Private Function FuncGetTone(ByRef MdxBin() As Byte, ByVal info As MDXInfo) As OpmTone()
        '-----------------------------------------------------------------------
        '   MdxBinから音色データを取り出し、OpmToneの配列に記録する
        '       GCC ver 2.6ベース
        '-----------------------------------------------------------------------

        Dim TmpPointer, NumTone As Integer
        Dim ToneTmp(0) As OpmTone

        NumTone = 0

        TmpPointer = info.ToneBasePoint
        Do While TmpPointer + 26 <= UBound(MdxBin)

            ' ReDim Preserve grows the array by one per record and keeps the voices already read.
            ReDim Preserve ToneTmp(NumTone)
            With ToneTmp(NumTone)
                .Initialize()

                .number = CByte(&HFF And (MdxBin(TmpPointer)))
                .FB = CByte(7 And (MdxBin(TmpPointer + 1) \ 8))
                .CON = CByte(7 And (MdxBin(TmpPointer + 1) Mod 8))
                .OM = CByte((&HF) And (MdxBin(TmpPointer + 2)))

                ' Each operator parameter takes four consecutive bytes stored in operator order 0,
                ' 2, 1, 3, so the second byte goes to index 2 and the third to index 1.
                ' SubOutputTone prints indices 0 to 3 in plain order.
                .DT1(0) = CByte(7 And (MdxBin(TmpPointer + 3) \ 16))
                .MUL(0) = CByte((&HF) And (MdxBin(TmpPointer + 3)) Mod 16)
                .DT1(2) = CByte(7 And (MdxBin(TmpPointer + 4) \ 16))
                .MUL(2) = CByte((&HF) And (MdxBin(TmpPointer + 4)) Mod 16)
                .DT1(1) = CByte(7 And (MdxBin(TmpPointer + 5) \ 16))
                .MUL(1) = CByte((&HF) And (MdxBin(TmpPointer + 5)) Mod 16)
                .DT1(3) = CByte(7 And (MdxBin(TmpPointer + 6) \ 16))
                .MUL(3) = CByte((&HF) And (MdxBin(TmpPointer + 6)) Mod 16)

                .TL(0) = CByte(&H7F And (MdxBin(TmpPointer + 7)))
                .TL(2) = CByte(&H7F And (MdxBin(TmpPointer + 8)))
                .TL(1) = CByte(&H7F And (MdxBin(TmpPointer + 9)))
                .TL(3) = CByte(&H7F And (MdxBin(TmpPointer + 10)))

                ' KS sits in the top two bits and AR in the low five, so &HDF gives KS 3 and AR
                ' 31.
                .KS(0) = CByte(3 And (MdxBin(TmpPointer + 11) \ 64))
                .AR(0) = CByte((&H1F) And (MdxBin(TmpPointer + 11)) Mod 64)
                .KS(2) = CByte(3 And (MdxBin(TmpPointer + 12) \ 64))
                .AR(2) = CByte((&H1F) And (MdxBin(TmpPointer + 12)) Mod 64)
                .KS(1) = CByte(3 And (MdxBin(TmpPointer + 13) \ 64))
                .AR(1) = CByte((&H1F) And (MdxBin(TmpPointer + 13)) Mod 64)
                .KS(3) = CByte(3 And (MdxBin(TmpPointer + 14) \ 64))
                .AR(3) = CByte((&H1F) And (MdxBin(TmpPointer + 14)) Mod 64)

                ' The top bit is AME and the low five bits are DR.
                .AME(0) = CByte(1 And (MdxBin(TmpPointer + 15) \ 128))
                .DR(0) = CByte((&H1F) And (MdxBin(TmpPointer + 15)) Mod 128)
                .AME(2) = CByte(1 And (MdxBin(TmpPointer + 16) \ 128))
                .DR(2) = CByte((&H1F) And (MdxBin(TmpPointer + 16)) Mod 128)
                .AME(1) = CByte(1 And (MdxBin(TmpPointer + 17) \ 128))
                .DR(1) = CByte((&H1F) And (MdxBin(TmpPointer + 17)) Mod 128)
                .AME(3) = CByte(1 And (MdxBin(TmpPointer + 18) \ 128))
                .DR(3) = CByte((&H1F) And (MdxBin(TmpPointer + 18)) Mod 128)

                .DT2(0) = CByte(3 And (MdxBin(TmpPointer + 19) \ 64))
                .SR(0) = CByte((&H1F) And (MdxBin(TmpPointer + 19)) Mod 64)
                .DT2(2) = CByte(3 And (MdxBin(TmpPointer + 20) \ 64))
                .SR(2) = CByte((&H1F) And (MdxBin(TmpPointer + 20)) Mod 64)
                .DT2(1) = CByte(3 And (MdxBin(TmpPointer + 21) \ 64))
                .SR(1) = CByte((&H1F) And (MdxBin(TmpPointer + 21)) Mod 64)
                .DT2(3) = CByte(3 And (MdxBin(TmpPointer + 22) \ 64))
                .SR(3) = CByte((&H1F) And (MdxBin(TmpPointer + 22)) Mod 64)

                ' Mod and \ bind tighter than And, so SL is the high nibble and RR the low nibble:
                ' &H2F gives SL 2 and RR 15.
                .SL(0) = CByte((&HF) And (MdxBin(TmpPointer + 23)) \ 16)
                .RR(0) = CByte((&HF) And (MdxBin(TmpPointer + 23)) Mod 16)
                .SL(2) = CByte((&HF) And (MdxBin(TmpPointer + 24)) \ 16)
                .RR(2) = CByte((&HF) And (MdxBin(TmpPointer + 24)) Mod 16)
                .SL(1) = CByte((&HF) And (MdxBin(TmpPointer + 25)) \ 16)
                .RR(1) = CByte((&HF) And (MdxBin(TmpPointer + 25)) Mod 16)
                .SL(3) = CByte((&HF) And (MdxBin(TmpPointer + 26)) \ 16)
                .RR(3) = CByte((&HF) And (MdxBin(TmpPointer + 26)) Mod 16)
            End With
            NumTone = NumTone + 1

            ' Records are packed back to back, 27 bytes each.
            TmpPointer = TmpPointer + 27
        Loop

        FuncGetTone = ToneTmp

    End Function


    ''' <summary>
    ''' Writes the header directives. Each optional line follows the check box that also drives the
    ''' matching output: #OCTA_X goes with CheckBox2, which reverses the octave marks in Bin2MML,
    ''' and #CAPITAL_REV goes with CheckBox5, which drives the case swap in CapitalRev.
    ''' </summary>
    Private Sub SubOutputHeader(ByVal Info As MDXInfo)
        Dim Header As New System.Text.StringBuilder

        Header.Append("#TITLE " & Info.Title & vbCrLf)
        ' A PCM file name only produces a commented-out directive, and the name itself is not
        ' written.
        If Info.PcmFile <> "" Then Header.Append(";#pcmfile" & vbCrLf)
        ' The voice mode is copied from ComboBox1, the same text SubOutputTone parses to choose
        ' its layout.
        Header.Append("#VOICE_MODE " & ComboBox1.Text & vbCrLf)
        If CheckBox2.Checked = True Then Header.Append("#OCTA_X" & vbCrLf)
        If CheckBox5.Checked = True Then Header.Append("#CAPITAL_REV" & vbCrLf)
        Header.Append("#OPM8" & vbCrLf)
        If CheckBox7.Checked = True Then Header.Append("#DETUNE_EXP" & vbCrLf)
        ' These directives describe the range FuncVolume maps to: volumes 0 to 15 spread from 85
        ' to 125.
        If CheckBox4.Checked = True Then Header.Append("#V_STEP 15" & vbCrLf & "#VOLMAX 125" & vbCrLf & "#VOLMIN 85" & vbCrLf)
        Header.Append(vbCrLf)
        TextBox1.Text = TextBox1.Text & Header.ToString

        Header = Nothing
    End Sub

    Private Sub SubOutputTone(ByVal tone() As OpmTone)
        Dim opNum, toneCount As Integer
        Dim str As New System.Text.StringBuilder

        For toneCount = 0 To UBound(tone)
            With tone(toneCount)

                str.Append("@" & CStr(tone(toneCount).number) & " {" & vbCrLf)
                Select Case CInt(ComboBox1.Text)
                    Case 5
                        ' AF packs feedback above the connection bits as FB * 8 + CON, so FB 7
                        ' with CON 2 prints 58; the remaining columns are written as 0.
                        str.Append(";AF, OP, WF, SY, SP, PMD, AMD, PMS, AMS, PAN, NOI" & vbCrLf & _
                                   FuncStrNum2(CByte((.FB * 8) + .CON)) & "," & _
                                   FuncStrNum2(.OM) & "," & _
                                   FuncStrNum2(0) & "," & _
                                   FuncStrNum2(0) & "," & _
                                   FuncStrNum2(0) & "," & _
                                   FuncStrNum2(0) & "," & _
                                   FuncStrNum2(0) & "," & _
                                   FuncStrNum2(0) & "," & _
                                   FuncStrNum2(0) & "," & _
                                   FuncStrNum2(0) & "," & _
                                   FuncStrNum2(0) & "," & vbCrLf)
                    Case 4
                        str.Append(";AF, OP, PAN" & vbCrLf & _
                                   FuncStrNum2(CByte((.FB * 8) + .CON)) & "," & _
                                   FuncStrNum2(.OM) & "," & _
                                   FuncStrNum2(0) & vbCrLf)
                    Case 3
                    Case 2
                        str.Append(";CON  FL  OM" & vbCrLf & _
                                    FuncStrNum2(.CON) & "," & _
                                    FuncStrNum2(.FB) & "," & _
                                   FuncStrNum2(.OM) & vbCrLf)
                    Case 1
                    Case Else
                        str.Append(";PAN CON  FL  OM" & vbCrLf & _
                                    FuncStrNum2(0) & "," & _
                                    FuncStrNum2(.CON) & "," & _
                                    FuncStrNum2(.FB) & "," & _
                                    FuncStrNum2(.OM) & vbCrLf)
                End Select

                str.Append(";AR  DR  SR  RR  SL  TL  KS MUL DT1 DT2 AME" & vbCrLf)
                ' One row per operator, indices 0 to 3, in the column order of the heading line
                ' above.
                For opNum = 0 To 3
                    str.Append(FuncStrNum2(.AR(opNum)) & "," & _
                               FuncStrNum2(.DR(opNum)) & "," & _
                               FuncStrNum2(.SR(opNum)) & "," & _
                               FuncStrNum2(.RR(opNum)) & "," & _
                               FuncStrNum2(.SL(opNum)) & "," & _
                               FuncStrNum2(.TL(opNum)) & "," & _
                               FuncStrNum2(.KS(opNum)) & "," & _
                               FuncStrNum2(.MUL(opNum)) & "," & _
                               FuncStrNum2(.DT1(opNum)) & "," & _
                               FuncStrNum2(.DT2(opNum)) & "," & _
                               FuncStrNum2(.AME(opNum)) & vbCrLf)
                Next

                Select Case CInt(ComboBox1.Text)
                    Case 5
                    Case 4
                    Case 3
                        str.Append(";CON  FL  OM" & vbCrLf & _
                                    FuncStrNum2(.CON) & "," & _
                                    FuncStrNum2(.FB) & "," & _
                                  FuncStrNum2(.OM) & vbCrLf)
                    Case 2
                    Case 1
                        str.Append(";PAN CON  FL  OM" & vbCrLf & _
                                    FuncStrNum2(0) & "," & _
                                    FuncStrNum2(.CON) & "," & _
                                    FuncStrNum2(.FB) & "," & _
                                   FuncStrNum2(.OM) & vbCrLf)
                End Select

                str.Append("}" & vbCrLf)
            End With
        Next

        str.Append(vbCrLf)
        TextBox1.Text = TextBox1.Text & str.ToString

    End Sub

    ''' <summary>
    ''' Saves the option check boxes and the voice mode so Form1_Load can restore them. The window
    ''' bounds are saved in Form1_ResizeEnd, and the font and colours are saved when they are
    ''' chosen.
    ''' </summary>
    Private Sub Form1_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        My.Settings.UseSeparator = CheckBox1.Checked
        My.Settings.OctaveRev = CheckBox2.Checked
        My.Settings.UseLegato = CheckBox3.Checked
        My.Settings.UseVHeader = CheckBox4.Checked
        My.Settings.CapitalRev = CheckBox5.Checked
        My.Settings.MultiLine = CheckBox6.Checked
        My.Settings.DetuneExp = CheckBox7.Checked
        My.Settings.AutoCopy = CheckBox8.Checked
        ' The stored voice mode is left unchanged when no item is selected.
        If ComboBox1.SelectedItem <> "" Then My.Settings.VoiceMode = ComboBox1.SelectedItem
    End Sub

    ''' <summary>
    ''' Restores the window bounds, options, voice mode and text box look from My.Settings. It then
    ''' converts the file named by the first command-line argument, if that file exists, so the form
    ''' can open with output already shown.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim FileName As String

        Me.Text = "MX2NRT - 20090427"
        Me.Icon = My.Resources.MX2NRT_icon

        Me.Left = My.Settings.WindowLeft
        Me.Top = My.Settings.WindowTop
        Me.Width = My.Settings.WindowWidth
        Me.Height = My.Settings.WindowHeight

        CheckBox1.Checked = My.Settings.UseSeparator
        CheckBox2.Checked = My.Settings.OctaveRev
        CheckBox3.Checked = My.Settings.UseLegato
        CheckBox4.Checked = My.Settings.UseVHeader
        CheckBox5.Checked = My.Settings.CapitalRev
        CheckBox6.Checked = My.Settings.MultiLine
        CheckBox7.Checked = My.Settings.DetuneExp
        CheckBox8.Checked = My.Settings.AutoCopy

        ComboBox1.Text = My.Settings.VoiceMode

        TextBox1.Font = My.Settings.FontStyle
        TextBox1.ForeColor = My.Settings.FontColor
        TextBox1.BackColor = My.Settings.BackColor

        If My.Application.CommandLineArgs.Count > 0 Then
            FileName = My.Application.CommandLineArgs(0)
            If System.IO.File.Exists(FileName) = True Then
                Convert(FileName)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Records the bounds only in the normal state, so a maximised or minimised size never becomes
    ''' the restored window size.
    ''' </summary>
    Private Sub Form1_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd

        If Me.WindowState = FormWindowState.Normal Then
            With Me
                My.Settings.WindowLeft = .Left
                My.Settings.WindowTop = .Top
                My.Settings.WindowWidth = .Width
                My.Settings.WindowHeight = .Height
            End With
        End If

    End Sub

    ''' <summary>
    ''' Only the first dropped file is converted; DragEnter accepts the drop only when file-list
    ''' data is present, and that is the string array read here.
    ''' </summary>
    Private Sub TextBox1_DragDrop1(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox1.DragDrop
        Dim FileName As String = CType(e.Data.GetData(DataFormats.FileDrop), String())(0)

        If System.IO.File.Exists(FileName) = True Then
            Convert(FileName)
        End If
    End Sub

    Private Sub TextBox1_DragEnter1(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox1.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Copies the selection to the clipboard, then clears it; an empty selection does nothing.
    ''' </summary>
    Private Sub CutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click
        Dim str As String = TextBox1.SelectedText

        If str <> "" Then
            Clipboard.SetText(str)
            TextBox1.SelectedText = ""
        End If
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        Dim str As String = TextBox1.SelectedText

        If str <> "" Then
            Clipboard.SetText(str)
        End If
    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        If Clipboard.ContainsText Then
            TextBox1.SelectedText = Clipboard.GetText()
        End If
    End Sub

    Private Sub SelectAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllToolStripMenuItem.Click
        TextBox1.SelectAll()
    End Sub

    ''' <summary>
    ''' Runs when the Edit menu is clicked open. It enables Cut and Copy only with a selection,
    ''' Paste only when the clipboard holds text, and Select All only when there is text.
    ''' </summary>
    Private Sub EditToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditToolStripMenuItem.Click
        Dim flag As Boolean = Not (TextBox1.SelectedText = "")
        CutToolStripMenuItem.Enabled = flag
        CopyToolStripMenuItem.Enabled = flag
        PasteToolStripMenuItem.Enabled = Clipboard.ContainsText
        SelectAllToolStripMenuItem.Enabled = Not (TextBox1.Text = "")
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Converts the file again using the path in the status label, which Convert sets only after a
    ''' successful conversion; the existence check passes over a label that holds a progress message
    ''' or nothing.
    ''' </summary>
    Private Sub ReloadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReloadToolStripMenuItem.Click
        If IO.File.Exists(ToolStripStatusLabel1.Text) = True Then
            Convert(ToolStripStatusLabel1.Text)
        End If
    End Sub

    Private Sub ExitToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows Reload only when the status label names an existing file.
    ''' </summary>
    Private Sub FileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileToolStripMenuItem.Click
        ReloadToolStripMenuItem.Visible = IO.File.Exists(ToolStripStatusLabel1.Text)
        System.Windows.Forms.Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Decodes one track into MML text, from StartAdrs(TrackNum) up to the next entry, or until an
    ''' &amp;HF1 or unknown command. Each command becomes one token in prevNote, which is trimmed,
    ''' case-swapped by CapitalRev and appended to strLine; strLine is flushed into str once it
    ''' passes LineLen characters. Octaves are written relative to the previous note through
    ''' PrevOctave, and ties become &amp; marks or ( ) groups depending on CheckBox3. Tracks 1 to 8
    ''' are lettered A to H, while tracks 9 to 16 become P to W inside comments.
    ''' </summary>
    Private Function Bin2MML(ByRef MDXBin() As Byte, _
                             ByVal Info As MDXInfo, ByVal TrackNum As Integer) As String

        '-----------------------------------------------------------------------
        '   MDXBinのトラック解析を行う
        '       GCC ver 2.6ベース
        '-----------------------------------------------------------------------

        Bin2MML = ""

        '----------------------------------------------------------------
        ' 変数宣言
        '----------------------------------------------------------------

        Dim str As New System.Text.StringBuilder

        Dim i As Integer
        Dim strLine As String
        Dim prevNote As String = ""

        ' Set by a tie command. Without legato, the next note or rest appends & and clears it.
        Dim NumBlank As Boolean

        Dim CapitalRevFlag As Boolean 'CAPITAL_REVを有効にする

        Dim tempLeng As Integer
        ' Octave of the last note; 255 means none yet, so the next note writes an absolute octave.
        ' Voice changes, loop markers and the L marker reset it.
        Dim PrevOctave As Integer
        Dim A_Tune_D As Integer

        Dim Loop_cnt As Integer                '２重ループのカウンタ値

        ' Collects, per voice number, the distinct hardware LFO strings met on this track,
        ' separated by spaces.
        Dim LmaxArray(255) As String
        ' True while a tie group is open; in legato mode it keeps a second tie from opening
        ' another "(".
        Dim TieFlg As Boolean
        Dim TieAgainFlg As Boolean
        Dim LenNo As Integer
        Dim EffectFlag As Byte

        ' A line is flushed once it exceeds 78 characters, so a line can run past this by one
        ' token.
        Dim LineLen As Integer = 78
        Dim Separator As String        '区切り文字

        Dim ToneNumber As Byte
        ' HA_pmd and HA_amd hold the HP and HA values of the last full &HEA command, replayed when
        ' &HEA &H81 switches the LFO back on; both start at 0.
        Dim HA_pmd As Integer
        Dim HA_amd As Integer

        Dim PortamentDepth As Integer
        Dim SlfoP_Wait As Integer
        Dim SlfoP_Count As Integer
        Dim SlfoA_Wait As Integer
        Dim SlfoA_Count As Integer

        PrevOctave = 255
        TieAgainFlg = False
        EffectFlag = 0
        TieFlg = False

        SlfoP_Wait = 0
        SlfoP_Count = 0
        SlfoA_Wait = 0
        SlfoA_Count = 0

        ' CheckBox1 puts a space between tokens; without it the tokens run together.
        If CheckBox1.Checked Then
            Separator = " "
        Else
            Separator = ""
        End If


        CapitalRevFlag = CheckBox5.Checked

        '開始行を作成
        If CheckBox6.Checked = True Then
            ' Multi-line mode opens one brace block per track; tracks 9 to 16 also open a comment,
            ' which is closed again after the block.
            str.Append(Choose(TrackNum, "A {", "B {", "C {", "D {", "E {", "F {", "G {", "H {", _
                       "/*P {", "/*Q {", "/*R {", "/*S {", "/*T {", "/*U {", "/*V {", "/*W {") & vbCrLf)
            strLine = ""
        End If

        i = Info.StartAdrs(TrackNum)
        ' The bound is inclusive, but decoding normally stops earlier at the track's &HF1.
        Do While i <= Info.StartAdrs(TrackNum + 1)

            '行の初期化
            prevNote = ""

            'ループ処理
            If i = Info.LoopAdrs(TrackNum) Then
                ' Playback jumps back to this address from the end of the track. Resetting
                ' PrevOctave makes the first note after L carry an absolute octave.
                strLine = strLine & Separator & CapitalRev("L", CapitalRevFlag)
                PrevOctave = 255
            End If

            ' Each case builds at most one token and advances i past the command and its
            ' parameters; a wrong length here would misread every later byte of the track.
            Select Case MDXBin(i)
                Case &H0 To &H7F  '0CH〜7FH
                    ' A rest stores its length minus one, so &H2F (47) becomes 48 clocks, written
                    ' "r4".
                    prevNote = "r" & FuncToneLength(MDXBin(i) + 1)
                    '音が休符」の場合

                    If CheckBox3.Checked Then
                        ' In legato mode a rest closes the open ( group unless another tie follows
                        ' before the next note or rest.
                        If TieFlg = True Then
                            If IsTie(i + 1, MDXBin) = False Then
                                prevNote = prevNote & Separator & ")"
                                NumBlank = False
                                TieFlg = False
                            End If
                        End If
                    Else
                        ' Without legato, a rest that comes after a tie carries the & mark.
                        If NumBlank = True Then prevNote = prevNote & Separator & "&"
                        NumBlank = False
                    End If

                    i = i + 1
                Case &H80 To &HDF '80H〜DFH
                    '音が音符の場合
                    'オクターブ変更MMLを作成

                    If TrackNum < 9 Then
                        ' 255 is the only value above 10 that can occur here, since
                        ' FuncKeyCode2Octave returns 0 to 8 for note key codes; the first note
                        ' after a reset therefore gets an absolute octave.
                        If PrevOctave > 10 Then   '最初
                            PrevOctave = FuncKeyCode2Octave(MDXBin(i))
                            prevNote = FuncKeyCode2Note(MDXBin(i)) & FuncToneLength(MDXBin(i + 1) + 1)
                        Else
                            ' Previous octave minus new octave: moving from octave 4 to 5 gives -1
                            ' and one ">", and moving down gives "<". CheckBox2, announced by
                            ' #OCTA_X, flips the sign.
                            PrevOctave = PrevOctave - FuncKeyCode2Octave(MDXBin(i))
                            If CheckBox2.Checked Then PrevOctave = -PrevOctave
                            Select Case PrevOctave
                                Case 0
                                    prevNote = FuncKeyCode2NoteOnly(MDXBin(i)) & FuncToneLength(MDXBin(i + 1) + 1)
                                Case Is < 0
                                    prevNote = StrDup(Math.Abs(PrevOctave), ">") & Separator & FuncKeyCode2NoteOnly(MDXBin(i)) & FuncToneLength(MDXBin(i + 1) + 1)
                                Case Is > 0
                                    prevNote = StrDup(Math.Abs(PrevOctave), "<") & Separator & FuncKeyCode2NoteOnly(MDXBin(i)) & FuncToneLength(MDXBin(i + 1) + 1)
                            End Select
                            ' The new absolute octave becomes the base for the next comparison.
                            PrevOctave = FuncKeyCode2Octave(MDXBin(i))
                        End If


                        Select Case EffectFlag   'MML文字列作成
                            Case 0
                                '無加工
                            Case 1   'タイ
                                tempLeng = MDXBin(i + 1) + 1
                                prevNote = prevNote & "_" & FuncKeyCode2Note(CByte(MDXBin(i) + (PortamentDepth * tempLeng / 16384))) & FuncToneLength(tempLeng)
                                EffectFlag = 0
                            Case 2  'ポルタメント
                                tempLeng = MDXBin(i + 1) + 1
                                If MDXBin(i + 2) = &HF7 Then
                                    prevNote = prevNote & "_" & FuncKeyCode2Note(MDXBin(i + 3)) & FuncToneLength(MDXBin(i + 4) + 1 + tempLeng)
                                    i = i + 3
                                Else
                                    prevNote = prevNote & "_" & FuncKeyCode2Note(MDXBin(i + 2)) & FuncToneLength(MDXBin(i + 3) + 1 + tempLeng)
                                    i = i + 2
                                End If
                                EffectFlag = 0
                        End Select

                        If CheckBox3.Checked Then
                            If TieFlg = True Then
                                ' The tie check starts two bytes on, past the note's key code and
                                ' length, the same bytes that the i + 2 below skips.
                                If IsTie(i + 2, MDXBin) = False Then
                                    prevNote = prevNote & Separator & ")"
                                    NumBlank = False
                                    TieFlg = False
                                End If
                            End If
                        Else
                            If NumBlank = True Then
                                prevNote = prevNote & Separator & "&"
                            End If
                            NumBlank = False
                        End If

                        'フラグの解除
                        i = i + 2
                        ' Exit Select ends this case, so the octave code that follows runs only
                        ' for tracks 9 and above.
                        Exit Select

                    End If

                    If PrevOctave > 10 Then   '最初
                        PrevOctave = FuncKeyCode2Octave(MDXBin(i))
                        prevNote = FuncKeyCode2Note(MDXBin(i)) & FuncToneLength(MDXBin(i + 1) + 1)
                    Else
                        PrevOctave = PrevOctave - FuncKeyCode2Octave(MDXBin(i))
                        If CheckBox2.Checked Then PrevOctave = -PrevOctave
                        Select Case PrevOctave
                            Case 0
                                prevNote = FuncKeyCode2NoteOnly(MDXBin(i)) & FuncToneLength(MDXBin(i + 1) + 1)
                            Case Is < 0
                                prevNote = StrDup(Math.Abs(PrevOctave), ">") & Separator & FuncKeyCode2NoteOnly(MDXBin(i)) & FuncToneLength(MDXBin(i + 1) + 1)
                            Case Is > 0
                                prevNote = StrDup(Math.Abs(PrevOctave), "<") & Separator & FuncKeyCode2NoteOnly(MDXBin(i)) & FuncToneLength(MDXBin(i + 1) + 1)
                        End Select
                        PrevOctave = FuncKeyCode2Octave(MDXBin(i))
                    End If

                    If CheckBox3.Checked Then
                        If TieFlg = True Then
                            If IsTie(i + 2, MDXBin) = False Then
                                prevNote = prevNote & Separator & ")"
                                NumBlank = False
                                TieFlg = False
                            End If
                        End If
                    Else
                        If NumBlank = True Then
                            prevNote = prevNote & Separator & "&"
                        End If
                        NumBlank = False
                    End If
                    'フラグの解除
                    i = i + 2

                Case &HFF 'テンポコマンドは無加工で加える
                    ' Tempo: FuncTimerB2BPM converts the TimerB byte into the t value.
                    prevNote = "t" & FuncTimerB2BPM(MDXBin(i + 1))
                    i = i + 2
                Case &HFE  '音色セレクトは無加工で追加　例外であり小節中の作成場所は考えない
                    ' Register write: the two parameter bytes are written in decimal as "y
                    ' register,data".
                    prevNote = "y" & MDXBin(i + 1) & "," & MDXBin(i + 2)
                    i = i + 3

                Case &HFD
                    prevNote = "@" & MDXBin(i + 1)
                    ' ToneNumber is the index for LmaxArray. The octave is reset, so the next note
                    ' writes an absolute octave.
                    ToneNumber = MDXBin(i + 1)
                    PrevOctave = 255

                    i = i + 2

                Case &HFC
                    prevNote = "P" & MDXBin(i + 1)

                    i = i + 2

                Case &HFB  '音量
                    ' Values 0 to 21 become v. With the top bit set, the low seven bits are
                    ' subtracted from 127 to give V, so &H85 gives V122. Other values produce no
                    ' token, but their two bytes are still skipped.
                    Select Case MDXBin(i + 1)
                        Case 0 To 21
                            prevNote = "v" & MDXBin(i + 1)
                        Case 128 To 255   '&H80 To &HFF
                            prevNote = "V" & 127 - (MDXBin(i + 1) And 127)
                    End Select
                    i = i + 2

                Case &HFA  '音量ダウン
                    LenNo = 1
                    ' A run of repeated decrements collapses into one token: FA FA FA gives v-3
                    ' and leaves i past all three bytes.
                    Do While (MDXBin(i + 1) = &HFA)
                        LenNo = LenNo + 1
                        i = i + 1
                    Loop
                    prevNote = "v-" & LenNo
                    i = i + 1

                Case &HF9  '音量アップ
                    LenNo = 1
                    Do While (MDXBin(i + 1) = &HF9)
                        LenNo = LenNo + 1
                        i = i + 1
                    Loop
                    prevNote = "v+" & LenNo
                    i = i + 1
                Case &HF8  'クオンタイズ
                    ' Values 1 to 8 select q with Q0. From &H80 up, the byte is read as negative
                    ' and written as Q with q8, so &HFE gives Q2. Any other value emits an error
                    ' comment.
                    Select Case MDXBin(i + 1)
                        Case 1 To 8
                            prevNote = "Q0" & Separator & "q" & MDXBin(i + 1)
                        Case 128 To 255  '&H80 To &HFF
                            prevNote = "q8" & Separator & "Q" & 256 - (MDXBin(i + 1))
                        Case Else
                            prevNote = "/*QUANTIZE:ERROR*/"
                    End Select
                    i = i + 2
                Case &HF7 'タイ

                    ' Legato mode opens ( only on the first tie of a group. Both modes set the
                    ' flags, so the following note or rest can close the group or carry &.
                    If CheckBox3.Checked Then

                        If TieFlg = False Then
                            prevNote = "("
                        End If
                        NumBlank = True
                        TieFlg = True
                    Else
                        prevNote = ""
                        NumBlank = True
                        TieFlg = True
                    End If

                    i = i + 1

                Case &HF6   '「ループ開始」
                    prevNote = "["
                    ' The repeat count comes from the first parameter byte, and the second byte is
                    ' skipped. The octave resets because playback reaches the loop body from more
                    ' than one place, so the next note writes an absolute octave.
                    Loop_cnt = Loop_cnt + 1
                    prevNote = prevNote & MDXBin(i + 1)
                    PrevOctave = 255
                    i = i + 3

                Case &HF5  '「ループ終了」
                    ' Loop end and loop exit also reset the octave, and each skips two parameter
                    ' bytes.
                    prevNote = "]"
                    PrevOctave = 255
                    Loop_cnt = Loop_cnt - 1
                    i = i + 3

                Case &HF4  '「ループ脱出」
                    prevNote = "/"
                    PrevOctave = 255
                    i = i + 3

                Case &HF3  ':D 指定
                    ' Detune is a big-endian word. With the top bit set, the inverted word plus
                    ' one is the magnitude, so FF F6 gives D-10.
                    Select Case MDXBin(i + 1)
                        Case Is > 127
                            A_Tune_D = FuncByte2Word(FuncRevBit(MDXBin(i + 1)), FuncRevBit(MDXBin(i + 2))) + 1
                            prevNote = "D-" & A_Tune_D
                        Case Else
                            A_Tune_D = FuncByte2Word(MDXBin(i + 1), MDXBin(i + 2))
                            prevNote = "D" & A_Tune_D
                    End Select
                    i = i + 3

                Case &HF2  'ポルタメント
                    ' The portamento depth is decoded as signed and written only inside comments.
                    PortamentDepth = FuncByte2Word(MDXBin(i + 1), MDXBin(i + 2), True)
                    prevNote = "/*portament*/" & "/*" & PortamentDepth & "*/"
                    i = i + 3
                    If CheckBox3.Checked Then
                        If TieFlg = True Then
                            If IsTie(i + 2, MDXBin) = False Then
                                prevNote = prevNote & Separator & ")"
                                NumBlank = False
                                TieFlg = False
                            End If
                        End If
                    Else
                        If NumBlank = True Then
                            prevNote = prevNote & Separator & "&"
                        End If
                        NumBlank = False
                    End If

                Case &HF1 'ループ要素
                    ' &HF1 ends the track's data; the bytes after it are the loop offset that
                    ' FuncGetInfo has already read.
                    Exit Do
                Case &HF0
                    prevNote = "/*keyondelay*/" & "/*" & MDXBin(i + 1) & "*/"
                    i = i + 2
                Case &HEF  ': track-sync
                    prevNote = "/*track-sync*/" & "/*" & MDXBin(i + 1) & "*/"
                    i = i + 2
                Case &HEE  'track-sync-wait
                    prevNote = "/*track-sync-wait*/"
                    i = i + 1
                Case &HED
                    Select Case TrackNum
                        Case 0 To 8
                            ' For tracks up to 8, a set top bit writes N with 31 minus the low
                            ' five bits, so &H85 gives N26; a clear top bit is written as N255.
                            Select Case MDXBin(i + 1) And &H80
                                Case &H80
                                    prevNote = "N" & Math.Abs(31 - (MDXBin(i + 1) And &H1F))
                                Case Else
                                    prevNote = "N255"
                            End Select
                        Case Else
                            prevNote = "/*set pcmfreq*/" & "/*" & MDXBin(i + 1) & "*/"
                    End Select
                    i = i + 2

                ' Pitch LFO: &H80 and &H81 are one-byte forms. Any other value is a waveform
                ' followed by a two-byte period and a two-byte depth, six bytes in all with the
                ' command, matching IsTie's skip.
                Case &HEC
                    i = i + 1
                    Select Case MDXBin(i)
                        Case &H80
                            prevNote = "SRP"
                        Case &H81
                            prevNote = "/*slfo(p)-on*/"
                        Case Else
                            If MDXBin(i + 3) > 127 Then
                                ' A negative depth is built as text, a minus sign joined to the
                                ' inverted word plus one, and converted to Integer on assignment;
                                ' FF F8 gives -8.
                                SlfoP_Count = "-" & FuncByte2Word(FuncRevBit(MDXBin(i + 3)), FuncRevBit(MDXBin(i + 4))) + 1
                            Else
                                SlfoP_Count = FuncByte2Word(MDXBin(i + 3), MDXBin(i + 4))
                            End If

                            ' The period is scaled by waveform: quartered for 0 and 4, halved for
                            ' 1, 2, 5 and 6, and kept for 3 and 7. For example, waveform 0 with
                            ' period 64 and depth 8 gives SP0,16,1, since 16 * 8 / 128 = 1.
                            Select Case MDXBin(i)
                                Case 0, 4    '半周期のdelay　depth
                                    SlfoP_Wait = (256 * MDXBin(i + 1) + MDXBin(i + 2)) >> 2
                                    prevNote = "SP" & CStr(MDXBin(i)) & "," & _
                                               SlfoP_Wait & "," & _
                                               Int(SlfoP_Wait * SlfoP_Count / 128)
                                Case 1, 5  '全周期　delay
                                    SlfoP_Wait = (256 * MDXBin(i + 1) + MDXBin(i + 2)) >> 1
                                    prevNote = "SP" & CStr(MDXBin(i)) & "," & _
                                                SlfoP_Wait & "," & _
                                                Int(SlfoP_Count / 256)
                                Case 2, 6    '全周期　depth
                                    SlfoP_Wait = (256 * MDXBin(i + 1) + MDXBin(i + 2)) >> 1
                                    prevNote = "SP" & CStr(MDXBin(i)) & "," & _
                                                SlfoP_Wait & "," & _
                                                Int(SlfoP_Wait * SlfoP_Count / 256)
                                Case 3, 7  '半周期
                                    SlfoP_Wait = 256 * MDXBin(i + 1) + MDXBin(i + 2)
                                    prevNote = "SP" & CStr(MDXBin(i)) & "," & _
                                                SlfoP_Wait & "," & _
                                                SlfoP_Count

                            End Select

                            ' The result is emitted only as a comment.
                            prevNote = "/*" & prevNote & "*/"

                            i = i + 4
                    End Select
                    i = i + 1

                Case &HEB
                    i = i + 1
                    Select Case MDXBin(i)
                        Case &H80
                            prevNote = "SRA"
                        Case &H81
                            prevNote = "/*slfo(a)-on*/"
                        Case Else
                            If MDXBin(i + 3) > 127 Then
                                ' The amplitude LFO uses the same layout and period scaling as
                                ' &HEC, with integer division for the derived value.
                                SlfoA_Count = "-" & 256 * FuncRevBit(MDXBin(i + 3)) + FuncRevBit(MDXBin(i + 4)) + 1
                            Else
                                SlfoA_Count = 256 * MDXBin(i + 3) + MDXBin(i + 4)
                            End If

                            Select Case MDXBin(i)
                                Case 0, 4    '半周期のdelay　depth
                                    SlfoA_Wait = (256 * MDXBin(i + 1) + MDXBin(i + 2)) >> 2
                                    prevNote = "SA" & CStr(MDXBin(i)) & "," & _
                                               SlfoA_Wait & "," & _
                                               SlfoA_Wait * SlfoA_Count \ 128
                                Case 1, 5  '全周期　delay
                                    SlfoA_Wait = (256 * MDXBin(i + 1) + MDXBin(i + 2)) >> 1
                                    prevNote = "SA" & CStr(MDXBin(i)) & "," & _
                                                SlfoA_Wait & "," & _
                                                SlfoA_Count \ 256
                                Case 2, 6    '全周期　depth
                                    SlfoA_Wait = (256 * MDXBin(i + 1) + MDXBin(i + 2)) >> 1
                                    prevNote = "SA" & CStr(MDXBin(i)) & "," & _
                                                SlfoA_Wait & "," & _
                                                SlfoA_Wait * SlfoA_Count \ 256
                                Case 3, 7   '半周期
                                    SlfoA_Wait = 256 * MDXBin(i + 1) + MDXBin(i + 2)
                                    prevNote = "SA" & CStr(MDXBin(i)) & "," & _
                                                SlfoA_Wait & "," & _
                                                SlfoA_Count

                            End Select

                            prevNote = "/*" & prevNote & "*/"

                            i = i + 4
                    End Select
                    i = i + 1

                Case &HEA
                    i = i + 1
                    ' &H80 switches both depths off, and &H81 restores HP and HA from the last
                    ' full command. Otherwise five bytes follow: the waveform (low two bits), the
                    ' frequency, two depths with the top bit masked off, and a byte holding HP in
                    ' the high nibble and HA in the low nibble, so &H52 gives HP5 HA2.
                    Select Case MDXBin(i)
                        Case &H80  'lfo-off
                            prevNote = "HP0" & Separator & "HA0"
                        Case &H81  'lfo-on
                            prevNote = "HP" & HA_pmd & Separator & "HA" & HA_amd
                        Case Else
                            If MDXBin(i) And &HFF Then
                                A_Tune_D = 1
                            Else
                                A_Tune_D = 0
                            End If
                            prevNote = "HL" & (MDXBin(i) And 3) & "," & MDXBin(i + 1) & "," & (MDXBin(i + 2) And &H7F) & "," & (MDXBin(i + 3) And &H7F) & Separator & "HP" & MDXBin(i + 4) \ 16 & Separator & "HA" & (MDXBin(i + 4) And 15)

                            HA_pmd = MDXBin(i + 4) \ 16
                            HA_amd = MDXBin(i + 4) And 15

                            i = i + 4
                    End Select

                    ' Every HL, HP and HA token is also collected once per voice in LmaxArray;
                    ' InStr keeps repeats out.
                    If InStr(LmaxArray(ToneNumber), prevNote) = 0 Then
                        LmaxArray(ToneNumber) = LmaxArray(ToneNumber) & " " & prevNote
                    End If
                    i = i + 1

                Case &HE9  'slfo-delay
                    prevNote = "/*slfo-delay*/" & "/*" & MDXBin(i + 1) & "*/"
                    i = i + 2

                Case &HE8
                    ' A single byte with no output; FuncGetInfo uses its presence at the start of
                    ' track 1 to set ExPcmMode.
                    i = i + 1

                Case &HE7  'フェードアウト
                    i = i + 1
                    ' The fade-out takes one parameter byte, plus one more when that byte is 1, so
                    ' the command spans two or three bytes.
                    If MDXBin(i) = 1 Then
                        i = i + 1
                        prevNote = "/*fadeout*/"
                    End If

                    i = i + 1

                Case Else
                    ' An unlisted byte ends the track, because its length is not known.
                    Exit Do
            End Select

            ' Empty tokens, such as an out-of-range volume, add nothing. Trimming removes the
            ' separator before the first token of a line.
            If Trim(prevNote) <> "" Then
                prevNote = Trim(prevNote)
                prevNote = CapitalRev(prevNote, CapitalRevFlag)
                strLine = Trim(strLine & Separator & prevNote)

                prevNote = ""
                ' The line is flushed after the token that pushes it past LineLen. In single-line
                ' mode every flushed line gets the track letter, and tracks 9 to 16 get a ; prefix
                ' that comments them out.
                If Len(strLine) > LineLen Then
                    If CheckBox6.Checked = True Then
                        str.Append(strLine & vbCrLf)
                    Else
                        str.Append(Choose(TrackNum, "A ", "B ", "C ", "D ", "E ", "F ", "G ", "H ", ";P ", ";Q ", ";R ", ";S ", ";T ", ";U ", ";V ", ";W ") & strLine & vbCrLf)
                    End If
                    strLine = ""
                End If
            End If

        Loop
        prevNote = CapitalRev(prevNote, CapitalRevFlag)
        strLine = strLine & Separator & prevNote

        ' Closes the block opened at the start, and in multi-line mode also the comment opened for
        ' tracks 9 to 16.
        If CheckBox6.Checked = True Then
            str.Append(strLine & "}" & vbCrLf)
            If TrackNum > 8 Then str.Append("*/" & vbCrLf)
        Else
            str.Append(Choose(TrackNum, "A ", "B ", "C ", "D ", "E ", "F ", "G ", "H ", ";P ", ";Q ", ";R ", ";S ", ";T ", ";U ", ";V ", ";W ") & strLine & vbCrLf)

            strLine = ""
        End If
        str.Append(vbCrLf)
        Bin2MML = str.ToString
    End Function

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        ' And binds looser than =, so this tests the Control key together with the A key.
        If e.Control And e.KeyCode = Keys.A Then
            TextBox1.SelectAll()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Lets the user choose the output font and colour, between 8 and 30 points, and saves both to
    ''' My.Settings; any result other than Cancel is applied.
    ''' </summary>
    Private Sub FontToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontToolStripMenuItem.Click

        Dim FontDlg As New FontDialog

        With FontDlg
            .Font = TextBox1.Font
            .Color = TextBox1.ForeColor
            .MaxSize = 30
            .MinSize = 8
            .FontMustExist = True
            .AllowVerticalFonts = False
            .ShowColor = True
            .ShowEffects = True
            .FixedPitchOnly = False
            .AllowVectorFonts = True

            If .ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                TextBox1.Font = .Font
                TextBox1.ForeColor = .Color
                My.Settings.FontStyle = .Font
                My.Settings.FontColor = .Color
            End If
        End With

        FontDlg = Nothing

    End Sub

    ''' <summary>
    ''' Shows the about box modally and disposes it once it closes.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim f1 As New Dialog1

        f1.ShowDialog()

        f1.Dispose()
    End Sub


    ''' <summary>
    ''' Copies the selected item into Text, which SubOutputHeader and SubOutputTone read and
    ''' Form1_Load restores.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ComboBox1.Text = ComboBox1.SelectedItem
    End Sub

    ''' <summary>
    ''' Applies and saves a new background colour only when the dialog returns OK.
    ''' </summary>
    Private Sub BackColorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackColorToolStripMenuItem.Click

        Dim ColorDlg As New ColorDialog

        With ColorDlg
            .Color = TextBox1.BackColor
            .AllowFullOpen = True
            .SolidColorOnly = False

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                TextBox1.BackColor = .Color
                My.Settings.BackColor = .Color
            End If
        End With

    End Sub

    ''' <summary>
    ''' Formats SP followed by Delay, Depth, Steps and Type, joined by commas.
    ''' </summary>
    Private Function MakeSP(ByVal SP As SP) As String
        MakeSP = "SP" & SP.Delay & "," & SP.Depth & "," & SP.Steps & "," & SP.Type
    End Function

    ''' <summary>
    ''' Formats SA followed by Delay, Depth, Steps and Type, joined by commas.
    ''' </summary>
    Private Function MakeSA(ByVal SA As SA) As String
        MakeSA = "SA" & SA.Delay & "," & SA.Depth & "," & SA.Steps & "," & SA.Type
    End Function

End Class
