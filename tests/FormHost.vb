Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Opens Form1 as the program does, so its Load reads My.Settings, and runs its own Convert.
''' </summary>
Public MustInherit Class FormHost
    Implements IDisposable

    Protected ReadOnly MainForm As MX2NRT.Form1
    Protected ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())

    Protected Sub New()
        IO.Directory.CreateDirectory(Folder)
        Global.MX2NRT.My.MySettings.Default.Reload()
        MainForm = New MX2NRT.Form1()
        MainForm.Show()
    End Sub

    Protected Function WriteFile(ByVal data As Byte(), Optional ByVal name As String = "song.mdx") As String
        Dim path As String = IO.Path.Combine(Folder, name)
        IO.File.WriteAllBytes(path, data)
        Return path
    End Function

    Protected Function Convert(ByVal data As Byte()) As String
        Dim path As String = WriteFile(data)
        Dim ok As Boolean = GetType(MX2NRT.Form1).GetMethod("Convert", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(MainForm, New Object() {path})
        Assert.True(ok)
        Assert.Equal(path, MainForm.ToolStripStatusLabel1.Text)
        Return MainForm.TextBox1.Text
    End Function

    ''' <summary>
    ''' The line group that a track's letter starts, up to the blank line after it.
    ''' </summary>
    Protected Shared Function TrackLines(ByVal mml As String, ByVal start As String) As String
        Dim i As Integer = mml.IndexOf(vbCrLf & start, StringComparison.Ordinal) + 2
        Assert.True(i > 1, start & " not found")
        Return mml.Substring(i, mml.IndexOf(vbCrLf & vbCrLf, i, StringComparison.Ordinal) - i)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        MainForm.Dispose()
        Global.MX2NRT.My.MySettings.Default.Reload()
        IO.Directory.Delete(Folder, True)
    End Sub

End Class
