Partial Class Form1
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents watchDir As System.IO.FileSystemWatcher
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents ErrMessage As System.Windows.Forms.ErrorProvider
    Friend WithEvents optGenerateLog As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabSource = New System.Windows.Forms.TabPage
        Me.optGenerateLog = New System.Windows.Forms.CheckBox
        Me.txtProcessedFile = New System.Windows.Forms.TextBox
        Me.txtSource = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabDest = New System.Windows.Forms.TabPage
        Me.btnExit = New System.Windows.Forms.Button
        Me.BtnOK = New System.Windows.Forms.Button
        Me.lstEvents = New System.Windows.Forms.ListBox
        Me.grpEventLog = New System.Windows.Forms.GroupBox
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.txtDest = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TabXML = New System.Windows.Forms.TabPage
        Me.LblSummary = New System.Windows.Forms.Label
        Me.BtnSummary = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ErrMessage = New System.Windows.Forms.ErrorProvider
        Me.watchDir = New System.IO.FileSystemWatcher
        Me.icoNotify = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.mnuConfigure = New System.Windows.Forms.ContextMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.TabControl1.SuspendLayout()
        Me.TabSource.SuspendLayout()
        Me.TabDest.SuspendLayout()
        Me.grpEventLog.SuspendLayout()
        Me.TabXML.SuspendLayout()
        CType(Me.watchDir, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabSource, Me.TabDest, Me.TabXML})
        Me.TabControl1.ImageList = Me.ImageList1
        Me.TabControl1.Location = New System.Drawing.Point(24, 16)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(392, 360)
        Me.TabControl1.TabIndex = 0
        '
        'TabSource
        '
        Me.TabSource.Controls.AddRange(New System.Windows.Forms.Control() {Me.optGenerateLog, Me.txtProcessedFile, Me.txtSource, Me.Label3, Me.Label1})
        Me.TabSource.ImageIndex = 0
        Me.TabSource.Location = New System.Drawing.Point(4, 23)
        Me.TabSource.Name = "TabSource"
        Me.TabSource.Size = New System.Drawing.Size(376, 253)
        Me.TabSource.TabIndex = 0
        Me.TabSource.Text = "Source Options"
        '
        'optGenerateLog
        '
        Me.optGenerateLog.Location = New System.Drawing.Point(32, 192)
        Me.optGenerateLog.Name = "optGenerateLog"
        Me.optGenerateLog.Size = New System.Drawing.Size(304, 24)
        Me.optGenerateLog.TabIndex = 4
        Me.optGenerateLog.Text = "Generate event log for bad file format"
        '
        'txtProcessedFile
        '
        Me.txtProcessedFile.Location = New System.Drawing.Point(16, 128)
        Me.txtProcessedFile.Name = "txtProcessedFile"
        Me.txtProcessedFile.Size = New System.Drawing.Size(304, 20)
        Me.txtProcessedFile.TabIndex = 3
        Me.txtProcessedFile.Text = ""
        '
        'txtSource
        '
        Me.txtSource.Location = New System.Drawing.Point(144, 40)
        Me.txtSource.Name = "txtSource"
        Me.txtSource.Size = New System.Drawing.Size(168, 20)
        Me.txtSource.TabIndex = 2
        Me.txtSource.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 16)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Move processed file to:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Source Directory"
        '
        'TabDest
        '
        Me.TabDest.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnExit, Me.BtnOK, Me.lstEvents, Me.grpEventLog, Me.txtDest, Me.Label2})
        Me.TabDest.ImageIndex = 1
        Me.TabDest.Location = New System.Drawing.Point(4, 23)
        Me.TabDest.Name = "TabDest"
        Me.TabDest.Size = New System.Drawing.Size(376, 253)
        Me.TabDest.TabIndex = 1
        Me.TabDest.Text = "Destination Options"
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(208, 216)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(64, 32)
        Me.btnExit.TabIndex = 8
        Me.btnExit.Text = "Exit"
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(56, 216)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(64, 32)
        Me.BtnOK.TabIndex = 7
        Me.BtnOK.Text = "OK"
        '
        'lstEvents
        '
        Me.lstEvents.Location = New System.Drawing.Point(24, 80)
        Me.lstEvents.Name = "lstEvents"
        Me.lstEvents.Size = New System.Drawing.Size(312, 30)
        Me.lstEvents.TabIndex = 6
        '
        'grpEventLog
        '
        Me.grpEventLog.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnRefresh})
        Me.grpEventLog.Location = New System.Drawing.Point(8, 56)
        Me.grpEventLog.Name = "grpEventLog"
        Me.grpEventLog.Size = New System.Drawing.Size(352, 120)
        Me.grpEventLog.TabIndex = 3
        Me.grpEventLog.TabStop = False
        Me.grpEventLog.Text = "Event Log"
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(240, 88)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(96, 24)
        Me.btnRefresh.TabIndex = 4
        Me.btnRefresh.Text = "Refresh Log"
        '
        'txtDest
        '
        Me.txtDest.Location = New System.Drawing.Point(168, 16)
        Me.txtDest.Name = "txtDest"
        Me.txtDest.Size = New System.Drawing.Size(168, 20)
        Me.txtDest.TabIndex = 1
        Me.txtDest.Text = "TextBox1"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Destination Directory"
        '
        'TabXML
        '
        Me.TabXML.Controls.AddRange(New System.Windows.Forms.Control() {Me.LinkLabel1, Me.LblSummary, Me.BtnSummary})
        Me.TabXML.ImageIndex = 2
        Me.TabXML.Location = New System.Drawing.Point(4, 23)
        Me.TabXML.Name = "TabXML"
        Me.TabXML.Size = New System.Drawing.Size(384, 333)
        Me.TabXML.TabIndex = 2
        Me.TabXML.Text = "View XML"
        '
        'LblSummary
        '
        Me.LblSummary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblSummary.Location = New System.Drawing.Point(32, 64)
        Me.LblSummary.Name = "LblSummary"
        Me.LblSummary.Size = New System.Drawing.Size(296, 184)
        Me.LblSummary.TabIndex = 2
        Me.LblSummary.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'BtnSummary
        '
        Me.BtnSummary.Location = New System.Drawing.Point(112, 280)
        Me.BtnSummary.Name = "BtnSummary"
        Me.BtnSummary.Size = New System.Drawing.Size(120, 32)
        Me.BtnSummary.TabIndex = 1
        Me.BtnSummary.Text = "View Summary"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'watchDir
        '
        Me.watchDir.EnableRaisingEvents = True
        Me.watchDir.Filter = "*.doc"
        Me.watchDir.SynchronizingObject = Me
        '
        'icoNotify
        '
        Me.icoNotify.ContextMenu = Me.mnuConfigure
        Me.icoNotify.Text = "NotifyIcon1"
        Me.icoNotify.Visible = True
        '
        'mnuConfigure
        '
        Me.mnuConfigure.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "Configure Application"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "Exit"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Location = New System.Drawing.Point(264, 16)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.TabIndex = 3
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "View in IE"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(488, 397)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabControl1})
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.TabControl1.ResumeLayout(False)
        Me.TabSource.ResumeLayout(False)
        Me.TabDest.ResumeLayout(False)
        Me.grpEventLog.ResumeLayout(False)
        Me.TabXML.ResumeLayout(False)
        CType(Me.watchDir, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents icoNotify As System.Windows.Forms.NotifyIcon
    Friend WithEvents lstEvents As System.Windows.Forms.ListBox
    Friend WithEvents mnuConfigure As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents TabXML As System.Windows.Forms.TabPage
    Friend WithEvents grpEventLog As System.Windows.Forms.GroupBox
    Friend WithEvents BtnSummary As System.Windows.Forms.Button
    Friend WithEvents LblSummary As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents txtDest As System.Windows.Forms.TextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TabSource As System.Windows.Forms.TabPage
    Friend WithEvents txtProcessedFile As System.Windows.Forms.TextBox
    Friend WithEvents TabDest As System.Windows.Forms.TabPage
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSource As System.Windows.Forms.TextBox

End Class
