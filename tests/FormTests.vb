Imports System.Reflection

Public Class FormTests
    Inherits FormHost

    Private Shared Sub Raise(ByVal target As Control, ByVal handler As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, New Object() {e})
    End Sub

    <Fact>
    Public Sub KeepsTheOptionsAndVoiceModeAfterExit()
        Assert.Equal("MX2NRT - 20090427", Form.Text)
        Assert.NotNull(Form.Icon)
        Form.CheckBox1.Checked = True
        Form.CheckBox6.Checked = True
        Form.CheckBox8.Checked = True
        Form.ComboBox1.SelectedItem = "4"

        Form.ExitToolStripMenuItem.PerformClick()

        Assert.True(Form.IsDisposed)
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

        Raise(Form.TextBox1, "OnDragEnter", e)
        Raise(Form.TextBox1, "OnDragDrop", e)

        Assert.Equal(DragDropEffects.Copy, e.Effect)
        Assert.EndsWith("b.mdx", Form.ToolStripStatusLabel1.Text)
        Assert.Contains(vbCrLf & "A @2o3c8>>>c2" & vbCrLf, Form.TextBox1.Text)
    End Sub

    <Fact>
    Public Sub ReloadsTheFileUntilItIsRemoved()
        Convert(Mdx.NineTracks(Mdx.TrackB))
        Form.FileToolStripMenuItem.PerformClick()
        Assert.True(Form.ReloadToolStripMenuItem.Available)

        Form.CheckBox1.Checked = True
        Form.ReloadToolStripMenuItem.PerformClick()
        Dim reloaded As String = Form.TextBox1.Text
        Assert.Contains(vbCrLf & "A @2 o3c8 >>> c2 " & vbCrLf, reloaded)

        IO.File.Delete(Form.ToolStripStatusLabel1.Text)
        Form.ReloadToolStripMenuItem.PerformClick()
        Assert.Equal(reloaded, Form.TextBox1.Text)
        Form.FileToolStripMenuItem.PerformClick()
        Assert.False(Form.ReloadToolStripMenuItem.Available)
    End Sub

    <Fact>
    Public Sub EditsTheMmlThroughTheEditMenu()
        Form.TextBox1.Text = "abc def"
        Form.TextBox1.Select(0, 3)
        Form.EditToolStripMenuItem.PerformClick()
        Assert.True(Form.CutToolStripMenuItem.Enabled And Form.CopyToolStripMenuItem.Enabled)

        Form.CopyToolStripMenuItem.PerformClick()
        Form.TextBox1.Select(4, 3)
        Form.EditToolStripMenuItem.PerformClick()
        Assert.True(Form.PasteToolStripMenuItem.Enabled)
        Form.PasteToolStripMenuItem.PerformClick()
        Assert.Equal("abc abc", Form.TextBox1.Text)

        Form.TextBox1.Select(0, 4)
        Form.CutToolStripMenuItem.PerformClick()
        Assert.Equal("abc", Form.TextBox1.Text)
        Assert.Equal("abc ", Clipboard.GetText())

        Form.TextBox1.Select(0, 0)
        Form.EditToolStripMenuItem.PerformClick()
        Assert.False(Form.CutToolStripMenuItem.Enabled Or Form.CopyToolStripMenuItem.Enabled)
        Raise(Form.TextBox1, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.A))
        Assert.Equal("abc", Form.TextBox1.SelectedText)
    End Sub

End Class
