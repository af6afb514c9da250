''' <summary>
''' Drives the real Form1 under the X display (Xvfb) through its own controls and handlers.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own Form1, because xUnit builds a new instance of the class for every
    ''' test; the constructor shows it and Dispose tears it down.
    ''' </summary>
    Protected ReadOnly form As MyApp.Form1
    ''' <summary>
    ''' A per-instance folder named with a 32-digit hexadecimal GUID, so tests never share files;
    ''' nothing creates it here, and Dispose removes it only if some test made it.
    ''' </summary>
    Protected ReadOnly work As String = Path.Combine(Path.GetTempPath(), "myapp-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' Form1 loads its icons from the working directory, as when started beside them.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        form = New MyApp.Form1
        ' Show raises Load, and DoEvents then runs the messages it queued, so each test starts
        ' with a fully set-up visible form.
        form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The tray icon is hidden before the form is disposed, so no icon stays in the tray after
        ' the test.
        form.icoNotify.Visible = False
        form.Dispose()
        ' Tests that never create folders leave work absent, and Directory.Delete would throw on a
        ' missing path; True deletes the contents recursively.
        If Directory.Exists(work) Then Directory.Delete(work, True)
    End Sub

    <Fact>
    Public Sub OkWithMissingSourceFolderKeepsFormAndShowsSourceError()
        ' The destination tab is selected first, so the final assert shows OK switching to the
        ' source tab because of the error.
        form.TabControl1.SelectedTab = form.TabDest
        form.txtSource.Text = Path.Combine(work, "nowhere") & Path.DirectorySeparatorChar

        ' PerformClick runs the OK handler synchronously, and DoEvents processes whatever it
        ' queued before the form's state is read.
        form.BtnOK.PerformClick()
        Application.DoEvents()

        Assert.True(form.Visible)
        Assert.Equal("Invalid source directory", form.ErrMessage.GetError(form.txtSource))
        Assert.Same(form.TabSource, form.TabControl1.SelectedTab)
    End Sub

    ' Folders as the program wants them: existing, each ending with the separator.
    Private ReadOnly src As String = Path.Combine(work, "src") & Path.DirectorySeparatorChar
    ''' <summary>
    ''' Field initializers run in declaration order, so work is already set when src, dest and done
    ''' are built from it.
    ''' </summary>
    Private ReadOnly dest As String = Path.Combine(work, "dest") & Path.DirectorySeparatorChar
    Private ReadOnly done As String = Path.Combine(work, "done") & Path.DirectorySeparatorChar

    ''' <summary>Fills the three folder boxes with existing folders and clicks OK on its tab.</summary>
    Private Sub Start()
        For Each folder As String In {src, dest, done}
            ' CreateDirectory does nothing for a folder that already exists, so Start may follow
            ' code that made some of these.
            Directory.CreateDirectory(folder)
        Next
        form.txtSource.Text = src
        form.txtDest.Text = dest
        form.txtProcessedFile.Text = done
        form.TabControl1.SelectedTab = form.TabDest
        form.BtnOK.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Pumps the form's messages until the condition holds or ten seconds pass.</summary>
    Private Shared Function Pump(ByVal condition As Func(Of Boolean)) As Boolean
        Dim deadline As Date = Now.AddSeconds(10)
        ' The condition is checked before each pump, and the 20 ms sleep keeps the loop from
        ' spinning at full speed.
        While Not condition() AndAlso Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        ' The condition is evaluated once more, so a condition that becomes true just at the
        ' deadline still counts.
        Return condition()
    End Function

    ''' <summary>Writes a report beside the source folder and moves it in whole; true once it is processed.</summary>
    Private Function Drop(ByVal name As String, ByVal ParamArray lines() As String) As Boolean
        File.WriteAllLines(Path.Combine(work, name), lines)
        ' Both paths lie under work, so the move is a rename, and the watcher sees the file appear
        ' complete rather than half written.
        File.Move(Path.Combine(work, name), src & name)
        ' Success is judged by the file reaching the processed folder; if it is not there within
        ' ten seconds, the result is False.
        Return Pump(Function() File.Exists(done & name))
    End Function

    ''' <summary>Runs the action while a timer reads and closes each message box it shows.</summary>
    Private Shared Function Messages(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        ' A Forms timer ticks on the UI thread, and a message box's modal loop keeps dispatching
        ' those ticks, so the timer runs while action is blocked on the box.
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    ' The loop walks backwards, because Close removes the form
                                    ' from OpenForms and would shift any later indices.
                                    For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
                                        Dim box As Form = Application.OpenForms(i)
                                        If box.GetType().Name = "MessageBoxForm" Then
                                            ' The box's text is read from its private field by
                                            ' reflection, matched by the type name above.
                                            texts.Add(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(box))
                                            box.Close()
                                        End If
                                    Next
                                End Sub
        closer.Start()
        action()
        ' action returns only after every box it raised has been closed; disposing the timer stops
        ' further ticks.
        closer.Dispose()
        Return texts
    End Function

    ''' <summary>Calls a control's protected or private On... method, as its own input would.</summary>
    Private Shared Sub Raise(ByVal target As Object, ByVal method As String, ByVal e As EventArgs)
        ' Instance and NonPublic binding finds protected On... methods; Invoke calls one with the
        ' given event args as its single argument.
        target.GetType().GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(target, New Object() {e})
    End Sub

    Private Function FormIcon(ByVal field As String) As Icon
        ' The private icon field is returned by reference, so tests can check with Assert.Same
        ' which icon the tray shows.
        Return GetType(MyApp.Form1).GetField(field, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(form)
    End Function

    ''' <summary>Runs the program's message loop, docks the icon in the tray with OK and clicks; true when the
    ''' loop then ends by itself and no icon is left in the tray for Mono's shutdown to tear down.</summary>
    Private Function EndsProgram(ByVal click As Action) As Boolean
        ' ended stays True unless the guard fires first.
        Dim ended As Boolean = True
        Dim clicker As New Timer With {.Interval = 100}
        Dim guard As New Timer With {.Interval = 10000}
        ' The clicker stops itself on its first tick, so Start and the click run exactly once,
        ' inside the running message loop.
        AddHandler clicker.Tick, Sub()
                                     clicker.Stop()
                                     Start()
                                     click()
                                 End Sub
        AddHandler guard.Tick, Sub()
                                   ' After ten seconds the guard marks failure and closes the
                                   ' form, which ends Application.Run and keeps a hung test from
                                   ' blocking.
                                   ended = False
                                   form.Close()
                               End Sub
        clicker.Start()
        guard.Start()
        ' Application.Run returns only when the form closes, whether from the tested exit path or
        ' from the guard.
        Application.Run(form)
        guard.Dispose()
        clicker.Dispose()
        ' Passing needs both: the loop ended without the guard, and the exit path hid the tray
        ' icon.
        Return ended AndAlso Not form.icoNotify.Visible
    End Function

    Private Shared Function Logged(ByVal message As String) As Boolean
        For Each entry As Diagnostics.EventLogEntry In New Diagnostics.EventLog("Application").Entries
            ' Only entries from source MyApp count. Prefix matching lets a caller require the file
            ' name followed by ": ".
            If entry.Source = "MyApp" AndAlso entry.Message.StartsWith(message) Then Return True
        Next
        Return False
    End Function

    <Fact>
    Public Sub FolderBoxesTurnBlanchedAlmondForMissingFolderAndWhiteForExisting()
        ' The source box starts with this default path before any test changes it.
        Assert.Equal("F:\Creative\Source\", form.txtSource.Text)
        For Each box As TextBox In {form.txtSource, form.txtDest, form.txtProcessedFile}
            box.Text = Path.Combine(work, "nowhere")
            ' Each box is tested twice: a missing path must turn it BlanchedAlmond after a key-up,
            ' and the existing temp folder must turn it White again.
            Raise(box, "OnKeyUp", New KeyEventArgs(Keys.E))
            Assert.Equal(Color.BlanchedAlmond, box.BackColor)
            box.Text = Path.GetTempPath()
            Raise(box, "OnKeyUp", New KeyEventArgs(Keys.Divide))
            Assert.Equal(Color.White, box.BackColor)
        Next
    End Sub

    <Fact>
    Public Sub OkWithAllFoldersStartsWatcherShowsReadyAndHides()
        Start()

        Assert.False(form.Visible)
        Assert.True(form.watchDir.EnableRaisingEvents)
        Assert.Equal(src, form.watchDir.Path)
        Assert.Same(FormIcon("m_ready"), form.icoNotify.Icon)
        Assert.Equal(dest, form.txtDest.Text)
    End Sub

    <Fact>
    Public Sub OkWithMissingDestinationOrProcessedFolderShowsItsErrorAndTab()
        Directory.CreateDirectory(src)
        form.txtSource.Text = src
        form.txtDest.Text = dest
        form.txtProcessedFile.Text = done
        form.TabControl1.SelectedTab = form.TabDest

        form.BtnOK.PerformClick()
        ' The destination folder does not exist yet, so OK reports it and leaves the destination
        ' tab selected.
        Assert.Equal("Invalid destination directory", form.ErrMessage.GetError(form.txtDest))
        Assert.Same(form.TabDest, form.TabControl1.SelectedTab)

        Directory.CreateDirectory(dest)
        ' Once the destination exists, its error is cleared to "", and the missing processed
        ' folder is reported with the source tab selected.
        form.BtnOK.PerformClick()
        Assert.Equal("", form.ErrMessage.GetError(form.txtDest))
        Assert.Equal("Invalid processed file directory", form.ErrMessage.GetError(form.txtProcessedFile))
        Assert.Same(form.TabSource, form.TabControl1.SelectedTab)
        Assert.True(form.Visible)
    End Sub

    <Fact>
    Public Sub DroppedReportWritesMemoAndAmountToSummaryAndIsMoved()
        Start()

        ' The summary is expected to hold the memo token W0042 and the amount 1234.50 exactly as
        ' written in the report.
        Assert.True(Drop("week.doc", "MyMovies weekly sales", "Memo reference:W0042 week 42", "Total amount of sales: 1234.50", "End of report"))

        Dim summary As String = File.ReadAllText(dest & "Summary.xml")
        Assert.Contains("<Memo>W0042</Memo>", summary)
        Assert.Contains("<Amount>1234.50</Amount>", summary)
        Assert.False(File.Exists(src & "week.doc"))
        Assert.Same(FormIcon("m_ready"), form.icoNotify.Icon)
    End Sub

    <Fact>
    Public Sub UnreadableReportSetsErrorIconLogsAndIsMoved()
        ' A unique name makes Logged match only this run's entry, since the event log keeps
        ' entries from earlier runs.
        Dim name As String = Guid.NewGuid().ToString("N") & ".doc"
        Start()

        Assert.True(Drop(name, "too short"))

        Assert.Same(FormIcon("m_Error"), form.icoNotify.Icon)
        Assert.True(Logged(name & ": "))
        Assert.False(File.Exists(dest & "Summary.xml"))
    End Sub

    <Fact>
    Public Sub UnreadableReportIsNotLoggedWithCheckboxOff()
        Dim name As String = Guid.NewGuid().ToString("N") & ".doc"
        ' The checkbox is cleared before Start, so the watcher runs with logging off from the
        ' first report.
        form.optGenerateLog.Checked = False
        Start()

        Assert.True(Drop(name, "too short"))

        Assert.False(Logged(name))
    End Sub

    <Fact>
    Public Sub ReportAlreadyInProcessedFolderStaysWithErrorIconAndLog()
        Dim name As String = Guid.NewGuid().ToString("N") & ".doc"
        Start()
        File.WriteAllText(done & name, "earlier")

        ' done & name already exists, so Drop's wait returns at once and its result proves
        ' nothing; the error icon is awaited below instead.
        Drop(name, "Sales", "Memo reference:W0042", "Total amount of sales: 10.00", "")

        Assert.True(Pump(Function() form.icoNotify.Icon Is FormIcon("m_Error")))
        Assert.True(Logged(name & ": "))
        Assert.True(File.Exists(src & name))
        ' The earlier file in the processed folder keeps its "earlier" content.
        Assert.Equal("earlier", File.ReadAllText(done & name))
    End Sub

    <Fact>
    Public Sub ReportDroppedWhileAnotherIsHandledIsProcessedToo()
        Start()
        ' The second report is written outside the source folder now, so it can be moved in whole
        ' later.
        File.WriteAllText(Path.Combine(work, "second.doc"), "too short")
        ' The second report moves in while the first, long one is being handled.
        Dim dropper As New Threading.Thread(Sub()
                                                ' The tray text naming first.doc marks when the
                                                ' first report is being handled. SpinUntil gives up
                                                ' after ten seconds, and the move then happens
                                                ' anyway.
                                                Threading.SpinWait.SpinUntil(Function() form.icoNotify.Text = "Processed: first.doc", 10000)
                                                File.Move(Path.Combine(work, "second.doc"), src & "second.doc")
                                            End Sub)
        dropper.Start()

        ' A hundred thousand lines make the first report slow to handle, giving the second time to
        ' arrive.
        Assert.True(Drop("first.doc", Enumerable.Repeat("Sales", 100000).ToArray()))
        Assert.True(Pump(Function() File.Exists(done & "second.doc")))
    End Sub

    <Fact>
    Public Sub RefreshLogListsOnlyThisToolsEntries()
        ' GUID suffixes keep these entries apart from ones left by earlier runs.
        Dim mine As String = "mine " & Guid.NewGuid().ToString("N")
        Dim other As String = "other " & Guid.NewGuid().ToString("N")
        Diagnostics.EventLog.WriteEntry("MyApp", mine)
        Diagnostics.EventLog.WriteEntry("SomeOtherTool", other)
        form.TabControl1.SelectedTab = form.TabDest

        form.btnRefresh.PerformClick()

        Assert.Contains(mine, form.lstEvents.Items.Cast(Of String)())
        Assert.DoesNotContain(other, form.lstEvents.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub ViewSummaryShowsXmlTextOrTheErrorMessage()
        Directory.CreateDirectory(dest)
        form.txtDest.Text = dest
        form.TabControl1.SelectedTab = form.TabXML

        Dim shown As List(Of String) = Messages(Sub() form.BtnSummary.PerformClick())
        ' With no Summary.xml yet, exactly one message box appears, and its text frames the error.
        Assert.StartsWith("An error was returned: ", Assert.Single(shown))
        Assert.EndsWith("Please check the destination folder for summary", shown(0))

        File.WriteAllText(dest & "Summary.xml", "<Sales><Memo>W0042</Memo></Sales>")
        ' Once the file exists, no box appears and the label shows the raw XML text.
        Assert.Empty(Messages(Sub() form.BtnSummary.PerformClick()))
        Assert.Equal("<Sales><Memo>W0042</Memo></Sales>", form.LblSummary.Text)
    End Sub

    <Fact>
    Public Sub ViewInIEShowsMessageBeforeSummaryThenOpensIt()
        Dim link As New LinkLabelLinkClickedEventArgs(form.LinkLabel1.Links(0))
        Dim shown As List(Of String) = Messages(Sub() Raise(form.LinkLabel1, "OnLinkClicked", link))
        ' Before any summary exists, the link shows one box, compared after trimming whitespace.
        Assert.Equal("No File Found in Destination Directory", Assert.Single(shown).Trim())

        ' A stand-in opener first on PATH records what the system is asked to open.
        Dim bin As String = Path.Combine(work, "bin")
        Dim opened As String = Path.Combine(work, "opened")
        Directory.CreateDirectory(bin)
        ' The script writes its first argument into the opened file, recording the path it was
        ' asked to open.
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > " & opened & vbLf)
        ' WaitForExit makes sure the script is executable before anything on PATH can call it.
        Diagnostics.Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
        Dim search As String = Environment.GetEnvironmentVariable("PATH")
        ' bin goes first, joined with the Unix separator ":", so this script is found before any
        ' system opener; Finally restores the old value.
        Environment.SetEnvironmentVariable("PATH", bin & ":" & search)
        Try
            Start()
            Assert.True(Drop("week.doc", "Sales", "Memo reference:W0042", "Total amount of sales: 10.00", ""))
            Assert.Empty(Messages(Sub() Raise(form.LinkLabel1, "OnLinkClicked", link)))
            Assert.True(Pump(Function() File.Exists(opened)))
            ' The opener must be given the full path of the summary in the destination folder.
            Assert.Equal(dest & "Summary.xml", File.ReadAllText(opened).TrimEnd())
        Finally
            Environment.SetEnvironmentVariable("PATH", search)
        End Try
    End Sub

    <Fact>
    Public Sub TrayIconDoubleClickAndConfigureMenuBringFormBack()
        Start()
        ' After Start hides the form, a double-click on the tray icon shows it again, with the
        ' source path kept.
        Raise(form.icoNotify, "OnDoubleClick", EventArgs.Empty)
        Assert.True(form.Visible)
        Assert.Equal(src, form.txtSource.Text)

        form.BtnOK.PerformClick()
        Assert.False(form.Visible)
        ' The first item of the tray menu brings the form back, and the menu in use is
        ' mnuConfigure.
        form.icoNotify.ContextMenu.MenuItems(0).PerformClick()
        Assert.True(form.Visible)
        Assert.Same(form.mnuConfigure, form.icoNotify.ContextMenu)
    End Sub

    <Fact>
    Public Sub TrayMenuExitEndsProgram()
        ' The second tray menu item must end the message loop and hide the icon.
        Assert.True(EndsProgram(Sub() form.icoNotify.ContextMenu.MenuItems(1).PerformClick()))
    End Sub

    <Fact>
    Public Sub ExitButtonEndsProgram()
        Assert.True(EndsProgram(Sub()
                                    ' The form is shown again through the first menu item, so its
                                    ' Exit button can be clicked.
                                    form.icoNotify.ContextMenu.MenuItems(0).PerformClick()
                                    form.btnExit.PerformClick()
                                End Sub))
    End Sub
End Class
