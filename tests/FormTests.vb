Imports System.Reflection

Public Class FormTests
    Inherits FormHost

    Private Shared Sub Raise(ByVal target As Control, ByVal handler As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, New Object() {e})
    End Sub

    <Fact>
    Public Sub KeepsTheOptionsAndVoiceModeAfterExit()
        Assert.Equal("MX2NRT - 20090427", MainForm.Text)
        Assert.NotNull(MainForm.Icon)
        MainForm.CheckBox1.Checked = True
        MainForm.CheckBox6.Checked = True
        MainForm.CheckBox8.Checked = True
        MainForm.ComboBox1.SelectedItem = "4"

        MainForm.ExitToolStripMenuItem.PerformClick()

        Assert.True(MainForm.IsDisposed)
        Dim settings = Global.MX2NRT.My.MySettings.Default
        Assert.True(settings.UseSeparator And settings.MultiLine And settings.AutoCopy)
        Assert.False(settings.OctaveRev Or settings.UseLegato Or settings.UseVHeader Or settings.CapitalRev Or settings.DetuneExp)
        Assert.Equal("4", settings.VoiceMode)
        Using again As New MX2NRT.Form1()
            again.Show()
            Assert.True(again.CheckBox1.Checked And again.CheckBox6.Checked And again.CheckBox8.Checked)
            Assert.False(again.CheckBox2.Checked Or again.CheckBox3.Checked Or again.CheckBox4.Checked Or again.CheckBox5.Checked Or again.CheckBox7.Checked)
            Assert.Equal("4", again.ComboBox1.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ConvertsAnExistingFileNamedOnTheCommandLine()
        Dim path As String = WriteFile(Mdx.NineTracks(Mdx.TrackB))
        Dim application = Global.MX2NRT.My.MyProject.Application
        Dim commandLine As PropertyInfo = application.GetType().GetProperty("InternalCommandLine", BindingFlags.Instance Or BindingFlags.NonPublic)
        Try
            For Each name As String In New String() {path & ".missing", path}
                commandLine.SetValue(application, New ObjectModel.ReadOnlyCollection(Of String)(New String() {name}))
                Using started As New MX2NRT.Form1()
                    started.Show()
                    Assert.Equal(name = path, started.TextBox1.Text.Contains(vbCrLf & "A @2o3c8>>>c2" & vbCrLf))
                End Using
            Next
        Finally
            commandLine.SetValue(application, New ObjectModel.ReadOnlyCollection(Of String)(New String() {}))
        End Try
    End Sub

    <Fact>
    Public Sub ConvertsTheFirstDroppedFile()
        Dim data As New DataObject(DataFormats.FileDrop, New String() {WriteFile(Mdx.NineTracks(Mdx.TrackB), "b.mdx"), WriteFile(Mdx.NineTracks(Mdx.TrackA), "a.mdx")})
        Dim e As New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.None)

        Raise(MainForm.TextBox1, "OnDragEnter", e)
        Raise(MainForm.TextBox1, "OnDragDrop", e)

        Assert.Equal(DragDropEffects.Copy, e.Effect)
        Assert.EndsWith("b.mdx", MainForm.ToolStripStatusLabel1.Text)
        Assert.Contains(vbCrLf & "A @2o3c8>>>c2" & vbCrLf, MainForm.TextBox1.Text)
    End Sub

    <Fact>
    Public Sub ReloadsTheFileUntilItIsRemoved()
        Convert(Mdx.NineTracks(Mdx.TrackB))
        MainForm.FileToolStripMenuItem.PerformClick()
        Assert.True(MainForm.ReloadToolStripMenuItem.Available)

        MainForm.CheckBox1.Checked = True
        MainForm.ReloadToolStripMenuItem.PerformClick()
        Dim reloaded As String = MainForm.TextBox1.Text
        Assert.Contains(vbCrLf & "A @2 o3c8 >>> c2 " & vbCrLf, reloaded)

        IO.File.Delete(MainForm.ToolStripStatusLabel1.Text)
        MainForm.ReloadToolStripMenuItem.PerformClick()
        Assert.Equal(reloaded, MainForm.TextBox1.Text)
        MainForm.FileToolStripMenuItem.PerformClick()
        Assert.False(MainForm.ReloadToolStripMenuItem.Available)
    End Sub

    <Fact>
    Public Sub EditsTheMmlThroughTheEditMenu()
        MainForm.TextBox1.Text = "abc def"
        MainForm.TextBox1.Select(0, 3)
        MainForm.EditToolStripMenuItem.PerformClick()
        Assert.True(MainForm.CutToolStripMenuItem.Enabled And MainForm.CopyToolStripMenuItem.Enabled)

        MainForm.CopyToolStripMenuItem.PerformClick()
        MainForm.TextBox1.Select(4, 3)
        MainForm.EditToolStripMenuItem.PerformClick()
        Assert.True(MainForm.PasteToolStripMenuItem.Enabled)
        MainForm.PasteToolStripMenuItem.PerformClick()
        Assert.Equal("abc abc", MainForm.TextBox1.Text)

        MainForm.TextBox1.Select(0, 4)
        MainForm.CutToolStripMenuItem.PerformClick()
        Assert.Equal("abc", MainForm.TextBox1.Text)
        Assert.Equal("abc ", Clipboard.GetText())

        MainForm.TextBox1.Select(0, 0)
        MainForm.EditToolStripMenuItem.PerformClick()
        Assert.False(MainForm.CutToolStripMenuItem.Enabled Or MainForm.CopyToolStripMenuItem.Enabled)
        Dim mml As String = Convert(Mdx.NineTracks(Mdx.TrackA))
        Dim ctrlA As New KeyEventArgs(Keys.Control Or Keys.A)
        Raise(MainForm.TextBox1, "OnKeyDown", ctrlA)
        Assert.True(ctrlA.Handled)
        Assert.Equal(mml, MainForm.TextBox1.SelectedText)
    End Sub

End Class
