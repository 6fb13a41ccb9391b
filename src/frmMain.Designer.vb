<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLoadPhoto = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPasteCoordinates = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyDecimalDegrees_ = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyDegreesMinutesSeconds_ = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyDegreesDecimalMinutes_ = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUseAutoLoad = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUseShellExtension = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCheckUpdates = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.dlgOpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lnkElevation = New System.Windows.Forms.LinkLabel()
        Me.lnkLongitude = New System.Windows.Forms.LinkLabel()
        Me.lnkLatitude = New System.Windows.Forms.LinkLabel()
        Me.lblElevation = New System.Windows.Forms.Label()
        Me.cmdShowOnGoogleMaps = New System.Windows.Forms.Button()
        Me.lblLongitude = New System.Windows.Forms.Label()
        Me.lblLatitude = New System.Windows.Forms.Label()
        Me.conCopyOptions = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCopyValue = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCopyCompleteCoordinates = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyDecimalDegrees = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyDegreesMinutesSeconds = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCopyDegreesDecimalMinutes = New System.Windows.Forms.ToolStripMenuItem()
        Me.WebBrowser2 = New System.Windows.Forms.WebBrowser()
        Me.webviewer = New Microsoft.Web.WebView2.WinForms.WebView2()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.conCopyOptions.SuspendLayout()
        CType(Me.webviewer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuOptions, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(620, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLoadPhoto, Me.ToolStripSeparator1, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "&File"
        '
        'mnuLoadPhoto
        '
        Me.mnuLoadPhoto.Name = "mnuLoadPhoto"
        Me.mnuLoadPhoto.Size = New System.Drawing.Size(135, 22)
        Me.mnuLoadPhoto.Text = "&Load Photo"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(132, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(135, 22)
        Me.mnuExit.Text = "&Exit"
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPasteCoordinates, Me.ToolStripSeparator4, Me.mnuCopy})
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(39, 20)
        Me.mnuEdit.Text = "Edit"
        '
        'mnuPasteCoordinates
        '
        Me.mnuPasteCoordinates.Name = "mnuPasteCoordinates"
        Me.mnuPasteCoordinates.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.mnuPasteCoordinates.Size = New System.Drawing.Size(290, 22)
        Me.mnuPasteCoordinates.Text = "Paste coordinates from clipboard"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(287, 6)
        '
        'mnuCopy
        '
        Me.mnuCopy.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyDecimalDegrees_, Me.mnuCopyDegreesMinutesSeconds_, Me.mnuCopyDegreesDecimalMinutes_})
        Me.mnuCopy.Name = "mnuCopy"
        Me.mnuCopy.Size = New System.Drawing.Size(290, 22)
        Me.mnuCopy.Text = "Copy Coordinates"
        '
        'mnuCopyDecimalDegrees_
        '
        Me.mnuCopyDecimalDegrees_.Name = "mnuCopyDecimalDegrees_"
        Me.mnuCopyDecimalDegrees_.Size = New System.Drawing.Size(80, 22)
        Me.mnuCopyDecimalDegrees_.Text = "1"
        '
        'mnuCopyDegreesMinutesSeconds_
        '
        Me.mnuCopyDegreesMinutesSeconds_.Name = "mnuCopyDegreesMinutesSeconds_"
        Me.mnuCopyDegreesMinutesSeconds_.Size = New System.Drawing.Size(80, 22)
        Me.mnuCopyDegreesMinutesSeconds_.Text = "2"
        '
        'mnuCopyDegreesDecimalMinutes_
        '
        Me.mnuCopyDegreesDecimalMinutes_.Name = "mnuCopyDegreesDecimalMinutes_"
        Me.mnuCopyDegreesDecimalMinutes_.Size = New System.Drawing.Size(80, 22)
        Me.mnuCopyDegreesDecimalMinutes_.Text = "3"
        '
        'mnuOptions
        '
        Me.mnuOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUseAutoLoad, Me.mnuUseShellExtension})
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(61, 20)
        Me.mnuOptions.Text = "Options"
        '
        'mnuUseAutoLoad
        '
        Me.mnuUseAutoLoad.Name = "mnuUseAutoLoad"
        Me.mnuUseAutoLoad.Size = New System.Drawing.Size(245, 22)
        Me.mnuUseAutoLoad.Text = "Auto Load URL"
        '
        'mnuUseShellExtension
        '
        Me.mnuUseShellExtension.Name = "mnuUseShellExtension"
        Me.mnuUseShellExtension.Size = New System.Drawing.Size(245, 22)
        Me.mnuUseShellExtension.Text = "Enable Window Shell Integration"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCheckUpdates, Me.ToolStripSeparator3, Me.mnuAbout})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'mnuCheckUpdates
        '
        Me.mnuCheckUpdates.Name = "mnuCheckUpdates"
        Me.mnuCheckUpdates.Size = New System.Drawing.Size(180, 22)
        Me.mnuCheckUpdates.Text = "Check For Updates"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(177, 6)
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(180, 22)
        Me.mnuAbout.Text = "&About"
        '
        'dlgOpenFile
        '
        Me.dlgOpenFile.FileName = "OpenFileDialog1"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 552)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(620, 22)
        Me.StatusStrip1.TabIndex = 6
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(28, 17)
        Me.lblStatus.Text = "###"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lnkElevation)
        Me.GroupBox1.Controls.Add(Me.lnkLongitude)
        Me.GroupBox1.Controls.Add(Me.lnkLatitude)
        Me.GroupBox1.Controls.Add(Me.lblElevation)
        Me.GroupBox1.Controls.Add(Me.cmdShowOnGoogleMaps)
        Me.GroupBox1.Controls.Add(Me.lblLongitude)
        Me.GroupBox1.Controls.Add(Me.lblLatitude)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 27)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(600, 182)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        '
        'lnkElevation
        '
        Me.lnkElevation.AutoSize = True
        Me.lnkElevation.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.lnkElevation.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkElevation.Location = New System.Drawing.Point(123, 86)
        Me.lnkElevation.Name = "lnkElevation"
        Me.lnkElevation.Size = New System.Drawing.Size(86, 20)
        Me.lnkElevation.TabIndex = 12
        Me.lnkElevation.TabStop = True
        Me.lnkElevation.Text = "LinkLabel3"
        '
        'lnkLongitude
        '
        Me.lnkLongitude.AutoSize = True
        Me.lnkLongitude.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.lnkLongitude.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkLongitude.Location = New System.Drawing.Point(123, 56)
        Me.lnkLongitude.Name = "lnkLongitude"
        Me.lnkLongitude.Size = New System.Drawing.Size(86, 20)
        Me.lnkLongitude.TabIndex = 11
        Me.lnkLongitude.TabStop = True
        Me.lnkLongitude.Text = "LinkLabel2"
        '
        'lnkLatitude
        '
        Me.lnkLatitude.AutoSize = True
        Me.lnkLatitude.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.lnkLatitude.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkLatitude.Location = New System.Drawing.Point(123, 26)
        Me.lnkLatitude.Name = "lnkLatitude"
        Me.lnkLatitude.Size = New System.Drawing.Size(86, 20)
        Me.lnkLatitude.TabIndex = 10
        Me.lnkLatitude.TabStop = True
        Me.lnkLatitude.Text = "LinkLabel1"
        '
        'lblElevation
        '
        Me.lblElevation.AutoSize = True
        Me.lblElevation.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblElevation.Location = New System.Drawing.Point(24, 86)
        Me.lblElevation.Name = "lblElevation"
        Me.lblElevation.Size = New System.Drawing.Size(89, 20)
        Me.lblElevation.TabIndex = 9
        Me.lblElevation.Text = "lblElevation"
        '
        'cmdShowOnGoogleMaps
        '
        Me.cmdShowOnGoogleMaps.Location = New System.Drawing.Point(28, 124)
        Me.cmdShowOnGoogleMaps.Name = "cmdShowOnGoogleMaps"
        Me.cmdShowOnGoogleMaps.Size = New System.Drawing.Size(180, 39)
        Me.cmdShowOnGoogleMaps.TabIndex = 8
        Me.cmdShowOnGoogleMaps.Text = "Open in browser (Google Maps)"
        Me.cmdShowOnGoogleMaps.UseVisualStyleBackColor = True
        '
        'lblLongitude
        '
        Me.lblLongitude.AutoSize = True
        Me.lblLongitude.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLongitude.Location = New System.Drawing.Point(24, 56)
        Me.lblLongitude.Name = "lblLongitude"
        Me.lblLongitude.Size = New System.Drawing.Size(95, 20)
        Me.lblLongitude.TabIndex = 7
        Me.lblLongitude.Text = "lblLongitude"
        '
        'lblLatitude
        '
        Me.lblLatitude.AutoSize = True
        Me.lblLatitude.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLatitude.Location = New System.Drawing.Point(24, 26)
        Me.lblLatitude.Name = "lblLatitude"
        Me.lblLatitude.Size = New System.Drawing.Size(82, 20)
        Me.lblLatitude.TabIndex = 6
        Me.lblLatitude.Text = "lblLatitude"
        '
        'conCopyOptions
        '
        Me.conCopyOptions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyValue, Me.ToolStripSeparator2, Me.mnuCopyCompleteCoordinates})
        Me.conCopyOptions.Name = "conCopy"
        Me.conCopyOptions.Size = New System.Drawing.Size(221, 54)
        '
        'mnuCopyValue
        '
        Me.mnuCopyValue.Name = "mnuCopyValue"
        Me.mnuCopyValue.Size = New System.Drawing.Size(220, 22)
        Me.mnuCopyValue.Text = "Copy to clipboard"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(217, 6)
        '
        'mnuCopyCompleteCoordinates
        '
        Me.mnuCopyCompleteCoordinates.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyDecimalDegrees, Me.mnuCopyDegreesMinutesSeconds, Me.mnuCopyDegreesDecimalMinutes})
        Me.mnuCopyCompleteCoordinates.Name = "mnuCopyCompleteCoordinates"
        Me.mnuCopyCompleteCoordinates.Size = New System.Drawing.Size(220, 22)
        Me.mnuCopyCompleteCoordinates.Text = "Copy complete coordinates"
        '
        'mnuCopyDecimalDegrees
        '
        Me.mnuCopyDecimalDegrees.Name = "mnuCopyDecimalDegrees"
        Me.mnuCopyDecimalDegrees.Size = New System.Drawing.Size(173, 22)
        Me.mnuCopyDecimalDegrees.Text = "Decimal Degrees ()"
        '
        'mnuCopyDegreesMinutesSeconds
        '
        Me.mnuCopyDegreesMinutesSeconds.Name = "mnuCopyDegreesMinutesSeconds"
        Me.mnuCopyDegreesMinutesSeconds.Size = New System.Drawing.Size(173, 22)
        Me.mnuCopyDegreesMinutesSeconds.Text = "ddd"
        '
        'mnuCopyDegreesDecimalMinutes
        '
        Me.mnuCopyDegreesDecimalMinutes.Name = "mnuCopyDegreesDecimalMinutes"
        Me.mnuCopyDegreesDecimalMinutes.Size = New System.Drawing.Size(173, 22)
        Me.mnuCopyDegreesDecimalMinutes.Text = "ffff"
        '
        'WebBrowser2
        '
        Me.WebBrowser2.Location = New System.Drawing.Point(258, 375)
        Me.WebBrowser2.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser2.Name = "WebBrowser2"
        Me.WebBrowser2.Size = New System.Drawing.Size(20, 31)
        Me.WebBrowser2.TabIndex = 9
        '
        'webviewer
        '
        Me.webviewer.AllowExternalDrop = False
        Me.webviewer.CreationProperties = Nothing
        Me.webviewer.DefaultBackgroundColor = System.Drawing.Color.White
        Me.webviewer.Location = New System.Drawing.Point(12, 231)
        Me.webviewer.Name = "webviewer"
        Me.webviewer.Size = New System.Drawing.Size(600, 300)
        Me.webviewer.TabIndex = 11
        Me.webviewer.ZoomFactor = 1.0R
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(620, 574)
        Me.Controls.Add(Me.webviewer)
        Me.Controls.Add(Me.WebBrowser2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.Text = "Quick Photo GPS Extract"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.conCopyOptions.ResumeLayout(False)
        CType(Me.webviewer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLoadPhoto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dlgOpenFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mnuOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUseAutoLoad As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUseShellExtension As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblElevation As System.Windows.Forms.Label
    Friend WithEvents cmdShowOnGoogleMaps As System.Windows.Forms.Button
    Friend WithEvents lblLongitude As System.Windows.Forms.Label
    Friend WithEvents lblLatitude As System.Windows.Forms.Label
    Friend WithEvents lnkElevation As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkLongitude As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkLatitude As System.Windows.Forms.LinkLabel
    Friend WithEvents conCopyOptions As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuCopyValue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCopyCompleteCoordinates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCheckUpdates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEdit As ToolStripMenuItem
    Friend WithEvents mnuPasteCoordinates As ToolStripMenuItem
    Friend WithEvents mnuCopyDecimalDegrees As ToolStripMenuItem
    Friend WithEvents mnuCopyDegreesMinutesSeconds As ToolStripMenuItem
    Friend WithEvents mnuCopyDegreesDecimalMinutes As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents mnuCopy As ToolStripMenuItem
    Friend WithEvents mnuCopyDecimalDegrees_ As ToolStripMenuItem
    Friend WithEvents mnuCopyDegreesMinutesSeconds_ As ToolStripMenuItem
    Friend WithEvents mnuCopyDegreesDecimalMinutes_ As ToolStripMenuItem
    Friend WithEvents WebBrowser2 As WebBrowser
    Friend WithEvents webviewer As Microsoft.Web.WebView2.WinForms.WebView2
End Class
