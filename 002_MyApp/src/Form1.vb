Imports System.IO
Imports System.Xml

Public Class Form1

    ''' <summary>
    ''' Icons load from the working directory when the form is built. A missing file fails
    ''' construction.
    ''' </summary>
    Dim m_ready As Icon = New Icon("Ready.ICO")
    Dim m_Error As Icon = New Icon("Error.ICO")
    Dim m_Info As Icon = New Icon("Info.ICO")


    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'prefill textfields with values

        txtSource.Text = "F:\Creative\Source\"
        txtProcessedFile.Text = "F:\Creative\Processed\"
        txtDest.Text = "F:\Creative\Destination\"
        optGenerateLog.Checked = True

    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click

        'check if source file directory exists
        If Not Directory.Exists(txtSource.Text) Then

            'error and exit
            ErrMessage.SetError(txtSource, "Invalid source directory")
            txtSource.Focus()
            ' Switching tabs makes the error icon next to the failing box visible.
            TabControl1.SelectedTab = TabSource
            Return

        Else

            'clear error
            ErrMessage.SetError(txtSource, "")

        End If

        'check if destination file directory exists
        If Not Directory.Exists(txtDest.Text) Then

            'error and exit
            ErrMessage.SetError(txtDest, "Invalid destination directory")
            txtDest.Focus()
            TabControl1.SelectedTab = TabDest
            Return

        Else

            'clear error
            ErrMessage.SetError(txtDest, "")

        End If

        If Not Directory.Exists(txtProcessedFile.Text) Then

            'error and exit
            ErrMessage.SetError(txtProcessedFile, "Invalid processed file directory")
            txtProcessedFile.Focus()
            TabControl1.SelectedTab = TabSource
            Return

        Else

            'clear error
            ErrMessage.SetError(txtProcessedFile, "")

        End If

        ' The watcher starts only after all three folders pass the checks. Only *.doc files raise
        ' events.
        watchDir.Path = txtSource.Text
        watchDir.EnableRaisingEvents = True

        'change icon status
        Me.icoNotify.Icon = m_ready

        'make systray icon visible
        Me.icoNotify.Visible = True
        ' Hiding the form leaves the tray icon as the only way back, through its menu or a
        ' double-click.

        'hide form
        Me.Hide()

    End Sub

    Private Sub txtSource_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSource.KeyUp
        'check for source directory validity
        If Directory.Exists(txtSource.Text) Then
            'make background white
            txtSource.BackColor = Color.White
        Else
            txtSource.BackColor = Color.BlanchedAlmond
        End If
    End Sub

    Private Sub txtDest_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDest.KeyUp
        'check for destination directory validity
        If Directory.Exists(txtDest.Text) Then
            'make background white
            txtDest.BackColor = Color.White
        Else
            txtDest.BackColor = Color.BlanchedAlmond
        End If
    End Sub

    Private Sub txtProcessedFile_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProcessedFile.KeyUp
        'check for processed directory validity
        If Directory.Exists(txtProcessedFile.Text) Then
            'make background white
            txtProcessedFile.BackColor = Color.White
        Else
            txtProcessedFile.BackColor = Color.BlanchedAlmond
        End If
    End Sub

    Private Sub mnuConfigure_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConfigure.Popup

    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        'exit application
        Me.icoNotify.Visible = False
        Application.Exit()
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click

        ' make systray icon visible
        Me.icoNotify.Visible = True

        'show the form
        Me.Show()

    End Sub

    Private Sub icoNotify_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles icoNotify.DoubleClick
        'make the systray icon is invisible
        Me.icoNotify.Visible = False

        'show the form
        Me.Show()

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        'exit the application
        Me.icoNotify.Visible = False
        Application.Exit()
    End Sub

    Private Sub watchDir_Created(ByVal sender As System.Object, ByVal e As System.IO.FileSystemEventArgs) Handles watchDir.Created

        ' An entry is written only when the checkbox equals True.
        Dim blnLogError As Boolean = True
        Dim evlg As New EventLog
        evlg.Log = "Application"
        evlg.MachineName = "."
        ' This source name must match the filter in btnRefresh_Click.
        evlg.Source = "MyApp"

        'change icon status
        Me.icoNotify.Icon = m_Info

        'change tool text
        Me.icoNotify.Text = "Processed: " & e.Name

        'open the file in word
        Dim appword As New Word.ApplicationClass
        Dim doc As New Word.DocumentClass
        Dim value As Object

        value = e.FullPath
        Try
            'open the document
            doc = appword.Documents.Open(value)

            ' get the data you need in this string

            Dim MYrange As Word.Range = doc.Paragraphs.Item(2).Range
            Dim Mymemo As String = MYrange.Text
            ' Memo is the five characters at index 15 to 19 of paragraph 2. A paragraph shorter
            ' than 20 characters throws here, and the Catch below logs it.
            Mymemo = Mymemo.Substring(15, 5)

            'by finding the total number of paragraphs and converting it to string, then 
            'converting it back to double, then by reducing it by maybe 2, i could get the
            'last but one paragraph, where i could find my stuff to count(this was to avoid
            'the empty char thats always at the end of a sequential file like this!
            Dim Mylastpara As String = doc.Paragraphs.Count
            ' This is string arithmetic. A Count of 10 becomes "10", and minus 2 gives 8, so
            ' Item(8) is read. Items are 1-based, so a document with fewer than three paragraphs
            ' throws.
            Mylastpara = Mylastpara - 2

            'using Mylastara to get to the paragraph in question, dot range method, dotsetrange...
            'magic
            MYrange = doc.Paragraphs.Item(Mylastpara).Range
            ' Unit "1" is a character and count -1 pulls the end back one character. This drops
            ' the closing paragraph mark from Amount.
            MYrange.MoveEnd("1", "-1")


            Dim Mymoney As String = MYrange.Text
            ' Amount is everything from index 23 to the end. Shorter text throws and is logged.
            Mymoney = Mymoney.Substring(23)

            ' The path is built by concatenation, so the destination text must end with a
            ' backslash. With no encoding given, the writer uses UTF-8. Each report rewrites
            ' Summary.xml, so it holds only the latest memo and amount.
            Dim myWriter As New Xml.XmlTextWriter(txtDest.Text & "Summary.xml", Nothing)

            'start configuring xml file...
            myWriter.Formatting = Formatting.Indented
            myWriter.WriteComment("Summary of sales at MyMovies")
            myWriter.WriteStartElement("Sales")

            myWriter.WriteStartElement("Date")
            ' This is the date the file was processed, written in the current culture's format.
            myWriter.WriteAttributeString("Date", Convert.ToString(Date.Today))
            myWriter.WriteElementString("Memo", Mymemo)
            myWriter.WriteElementString("Amount", Mymoney)

            'close the main tag
            myWriter.WriteEndElement()
            ' The first end closes Date, and this one closes Sales.
            myWriter.WriteEndElement()

            'close the file maybe
            myWriter.Flush()
            myWriter.Close()


            'change icon status
            Me.icoNotify.Icon = m_ready
            'give a hyperlink to the file for one click opening
            LinkLabel1.Tag = txtDest.Text & "Summary.xml"

        Catch ex As Exception

            'if an error was caught

            'change icon to error
            Me.icoNotify.Icon = m_Error

            'change icon tooltip text
            Me.icoNotify.Text = "Error in " & e.Name

            'if user wanted to log events...
            If optGenerateLog.Checked() = blnLogError Then

                'log the error
                evlg.WriteEntry(e.Name & ": " & ex.Message)

            End If

        Finally

            ' Word is closed whether or not reading succeeded.
            appword.Quit()

        End Try

        'move the file to the alternative location
        Dim blnMoveOK As Boolean = False

        'keep trying to move the file while it is still in use
        While blnMoveOK = False

            Try

                ' This runs after the Try, so files that failed to parse are moved too. The
                ' processed folder text needs a trailing backslash.
                File.Move(e.FullPath, txtProcessedFile.Text & e.Name)
                blnMoveOK = True

            Catch ex As Exception When ex.HResult <> &H80070020

                'retrying cannot help (anything but a sharing violation): report it and leave the file
                Me.icoNotify.Icon = m_Error
                Me.icoNotify.Text = "Error in " & e.Name
                If optGenerateLog.Checked() = blnLogError Then
                    evlg.WriteEntry(e.Name & ": " & ex.Message)
                End If
                Exit While

            Catch

                'the file is still in use: don't report, try again

            End Try

        End While

    End Sub

    Private Sub BtnViewSummary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        lstEvents.Items.Clear()

        Dim evlg As New EventLog
        evlg.Log = "Application"
        evlg.MachineName = "."
        evlg.Source = "MyApp"

        Dim evt As EventLogEntry
        For Each evt In evlg.Entries
            ' Entries holds the whole Application log, so only this tool's own entries are listed.
            If evt.Source = "MyApp" Then
                lstEvents.Items.Add(evt.Message)
            End If
        Next

    End Sub

    Private Sub TabSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabSource.Click

    End Sub

    Private Sub BtnSummary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSummary.Click

        Try
            'read the xml file created
            Dim objSR As New StreamReader(txtDest.Text & "Summary.xml")
            ' The raw XML text is shown, not parsed.
            LblSummary.Text = objSR.ReadToEnd()
            objSR.Close()

        Catch ex As Exception

            Dim msgx As String

            msgx = "An error was returned: " & ex.Message() & "Please check the destination folder for summary"
            MessageBox.Show(msgx)

        End Try

    End Sub

    Private Sub txtProcessedFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProcessedFile.TextChanged

    End Sub

    Private Sub LblSummary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblSummary.Click

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        ' Tag is set only after a summary was written in this session.
        If (LinkLabel1.Tag = Nothing) Then
            MessageBox.Show("           No File Found in Destination Directory               ")
        Else
            'open the file with its default program
            Try
                ' The summary opens with whatever program is registered for .xml, through xdg-open.
                System.Diagnostics.Process.Start("xdg-open", """" & LinkLabel1.Tag & """")

            Catch ex As Exception

                MsgBox(ex.Message)

            End Try
        End If

    End Sub
End Class
