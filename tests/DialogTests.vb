Public Class DialogTests
    Inherits FormHost

    ''' <summary>
    ''' Accepts the modal dialog that the menu item opens, with its accept button where it has one.
    ''' </summary>
    Private Function Accept(ByVal item As ToolStripMenuItem) As Form
        Dim shown As Form = Nothing
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms
                                           If f.Modal Then shown = f
                                       Next
                                       If shown IsNot Nothing Then
                                           timer.Stop()
                                           If shown.AcceptButton Is Nothing Then shown.DialogResult = DialogResult.OK Else CType(shown.AcceptButton, Button).PerformClick()
                                       End If
                                   End Sub
            timer.Start()
            item.PerformClick()
        End Using
        Return shown
    End Function

    <Fact>
    Public Sub ShowsTheVersionAndClosesWithOk()
        Dim about As MX2NRT.Dialog1 = Assert.IsType(Of MX2NRT.Dialog1)(Accept(MainForm.AboutToolStripMenuItem))
        Assert.Contains("MX2NRT", about.Label1.Text)
        Assert.Contains("20090427", about.Label1.Text)
        Assert.True(about.IsDisposed)
    End Sub

    <Fact>
    Public Sub KeepsTheChosenFontAndColours()
        MainForm.TextBox1.Font = New Drawing.Font(Drawing.FontFamily.GenericMonospace, 10)
        MainForm.TextBox1.ForeColor = Drawing.Color.Navy
        MainForm.TextBox1.BackColor = Drawing.Color.Khaki
        Accept(MainForm.FontToolStripMenuItem)
        Accept(MainForm.BackColorToolStripMenuItem)
        Dim settings = Global.MX2NRT.My.MySettings.Default
        Assert.Equal(Drawing.FontFamily.GenericMonospace.Name, settings.FontStyle.Name)
        Assert.Equal(10, settings.FontStyle.Size)
        Assert.Equal(Drawing.Color.Navy.ToArgb(), settings.FontColor.ToArgb())
        Assert.Equal(Drawing.Color.Khaki.ToArgb(), settings.BackColor.ToArgb())
    End Sub

End Class
