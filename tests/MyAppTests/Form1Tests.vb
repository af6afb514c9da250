''' <summary>
''' Drives the real Form1 under the X display (Xvfb) through its own controls and handlers.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    Protected ReadOnly form As MyApp.Form1
    Protected ReadOnly work As String = Path.Combine(Path.GetTempPath(), "myapp-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' Form1 loads its icons from the working directory, as when started beside them.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        form = New MyApp.Form1
        form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.icoNotify.Visible = False
        form.Dispose()
        If Directory.Exists(work) Then Directory.Delete(work, True)
    End Sub

    <Fact>
    Public Sub OkWithMissingSourceFolderKeepsFormAndShowsSourceError()
        form.TabControl1.SelectedTab = form.TabDest
        form.txtSource.Text = Path.Combine(work, "nowhere") & Path.DirectorySeparatorChar

        form.BtnOK.PerformClick()
        Application.DoEvents()

        Assert.True(form.Visible)
        Assert.Equal("Invalid source directory", form.ErrMessage.GetError(form.txtSource))
        Assert.Same(form.TabSource, form.TabControl1.SelectedTab)
    End Sub
End Class
