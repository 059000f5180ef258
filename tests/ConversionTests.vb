Public Class ConversionTests
    Inherits FormHost

    Private Shared ReadOnly TrackALine As String = "A t87@1v10Q0q8o4c4r4c4&d4L[2o4e4>c4]"
    Private Shared ReadOnly Operators As String = ";AR  DR  SR  RR  SL  TL  KS MUL DT1 DT2 AME" & vbCrLf &
                                                  " 31,  5,  1,  2,  1, 10,  1,  1,  1,  1,  1" & vbCrLf &
                                                  " 31,  7,  3,  6,  5, 30,  0,  3,  3,  3,  1" & vbCrLf &
                                                  " 31,  6,  2,  4,  3, 20,  2,  2,  2,  2,  0" & vbCrLf &
                                                  " 31,  8,  4,  8,  7, 40,  3,  4,  4,  0,  0" & vbCrLf

    <Fact>
    Public Sub ConvertsHeaderVoicesAndTracks()
        Dim mml As String = Convert(Mdx.NineTracks(Mdx.TrackA, Mdx.TrackB))

        Assert.StartsWith("#TITLE テスト曲" & vbCrLf & "#VOICE_MODE 0" & vbCrLf & "#OPM8" & vbCrLf & vbCrLf &
                          "@1 {" & vbCrLf & ";PAN CON  FL  OM" & vbCrLf & "  0,  2,  7, 15" & vbCrLf & Operators & "}" & vbCrLf &
                          "@2 {" & vbCrLf & ";PAN CON  FL  OM" & vbCrLf & "  0,  7,  0,  0" & vbCrLf, mml)
        Assert.Equal(TrackALine, TrackLines(mml, "A "))
        Assert.Equal("B @2o3c8>>>c2", TrackLines(mml, "B "))
        Assert.Equal(";P ", TrackLines(mml, ";P "))
    End Sub

    <Theory>
    <InlineData(1, ";PAN CON  FL  OM", "  0,  2,  7, 15", True)>
    <InlineData(2, ";CON  FL  OM", "  2,  7, 15", False)>
    <InlineData(3, ";CON  FL  OM", "  2,  7, 15", True)>
    <InlineData(4, ";AF, OP, PAN", " 58, 15,  0", False)>
    <InlineData(5, ";AF, OP, WF, SY, SP, PMD, AMD, PMS, AMS, PAN, NOI", " 58, 15,  0,  0,  0,  0,  0,  0,  0,  0,  0,", False)>
    Public Sub LaysOutTheVoicesPerVoiceMode(ByVal mode As Integer, ByVal header As String, ByVal values As String, ByVal after As Boolean)
        Dim algorithm As String = header & vbCrLf & values & vbCrLf
        MainForm.ComboBox1.SelectedItem = CStr(mode)

        Dim mml As String = Convert(Mdx.NineTracks(Mdx.TrackA))

        Assert.Contains("#VOICE_MODE " & mode & vbCrLf, mml)
        Assert.Contains("@1 {" & vbCrLf & If(after, "", algorithm) & Operators & If(after, algorithm, "") & "}" & vbCrLf, mml)
    End Sub

    <Fact>
    Public Sub WritesTheOptionalHeadersInOrder()
        MainForm.CheckBox2.Checked = True
        MainForm.CheckBox4.Checked = True
        MainForm.CheckBox5.Checked = True
        MainForm.CheckBox7.Checked = True

        Dim mml As String = Convert(Mdx.NineTracks(Mdx.TrackA))

        Assert.StartsWith("#TITLE テスト曲" & vbCrLf & "#VOICE_MODE 0" & vbCrLf & "#OCTA_X" & vbCrLf & "#CAPITAL_REV" & vbCrLf &
                          "#OPM8" & vbCrLf & "#DETUNE_EXP" & vbCrLf & "#V_STEP 15" & vbCrLf & "#VOLMAX 125" & vbCrLf & "#VOLMIN 85" & vbCrLf & vbCrLf & "@1 {", mml)
    End Sub

    <Theory>
    <InlineData(1, "A t87 @1 v10 Q0 q8 o4c4 r4 c4 & d4 L [2 o4e4 > c4 ] ")>
    <InlineData(2, "A t87@1v10Q0q8o4c4r4c4&d4L[2o4e4<c4]")>
    <InlineData(3, "A t87@1v10Q0q8o4c4r4(c4)d4L[2o4e4>c4]")>
    <InlineData(5, "A T87@1V10q0Q8O4C4R4C4&D4l[2O4E4>C4]")>
    Public Sub AppliesTheTrackOptions(ByVal number As Integer, ByVal line As String)
        CType(MainForm.TabPage2.Controls("CheckBox" & number), CheckBox).Checked = True

        Assert.Equal(line, TrackLines(Convert(Mdx.NineTracks(Mdx.TrackA)), "A "))
    End Sub

    <Fact>
    Public Sub WritesTheBraceFormWithTracksPastHCommentedOut()
        MainForm.CheckBox6.Checked = True

        Dim mml As String = Convert(Mdx.NineTracks(Mdx.TrackA))

        Assert.Equal("A {" & vbCrLf & TrackALine.Substring(2) & "}", TrackLines(mml, "A {"))
        Assert.Equal("H {" & vbCrLf & "}", TrackLines(mml, "H {"))
        Assert.Equal("/*P {" & vbCrLf & "}" & vbCrLf & "*/", TrackLines(mml, "/*P {"))
    End Sub

    <Fact>
    Public Sub ReadsASeventeenWordTable()
        Dim tracks As New List(Of Byte())({Mdx.TrackA})
        Do While tracks.Count < 15
            tracks.Add(Mdx.EmptyTrack)
        Loop
        tracks.Add(New Byte() {&HFD, 3, &HA1, &H2F, &HF1, 0})

        Dim mml As String = Convert(Mdx.Build(tracks, Mdx.Voice1))

        Assert.Equal(TrackALine, TrackLines(mml, "A "))
        Assert.Equal(";V ", TrackLines(mml, ";V "))
        Assert.Equal(";W @3o3c4", TrackLines(mml, ";W "))
    End Sub

    <Fact>
    Public Sub PlacesALoopPoint256BytesBeforeTheTrackEnd()
        Dim track As New List(Of Byte)(New Byte() {&HFD, 1, &HAD, &H2F, &H2F})
        For n As Integer = 1 To 126
            track.AddRange(New Byte() {&HB1, &H17})
        Next
        track.AddRange(New Byte() {&HF1, &HFF, 0})

        Dim mml As String = Convert(Mdx.NineTracks(track.ToArray()))

        Assert.StartsWith("A @1o4c4Lr4o4e8e8", TrackLines(mml, "A "))
    End Sub

    <Fact>
    Public Sub CopiesTheMmlToTheClipboardWhenAsked()
        Clipboard.SetText("before")
        Convert(Mdx.NineTracks(Mdx.TrackA))
        Assert.Equal("before", Clipboard.GetText())

        MainForm.CheckBox8.Checked = True
        Dim mml As String = Convert(Mdx.NineTracks(Mdx.TrackB))

        Assert.Equal(mml, Clipboard.GetText())
    End Sub

End Class
