<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is False when reached from the finalizer, so the component container is only
        ' disposed on an explicit Dispose. It is also Nothing if InitializeComponent never ran.
        If disposing AndAlso components IsNot Nothing Then
            ' Disposes everything built with Me.components as its container: both timers, the
            ' three context menus and the tooltip.
            components.Dispose()
        End If
        ' The base call comes last so the form's handle and controls are released after the
        ' components they may use.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.picFlower = New System.Windows.Forms.PictureBox
        Me.timerKillMe = New System.Windows.Forms.Timer(Me.components)
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.PopMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UserMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuResetInfoScreens = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuResetDisclaimer = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuShowDisclaimerNow = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuResetLastUpdateCheckDay = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuResetLastRegistrationDay = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuResetLastVoteDay = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuResetLastUpdateOfferedDay = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDownloadUpgrade = New System.Windows.Forms.ToolStripMenuItem
        Me.MainToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.picBuy = New System.Windows.Forms.PictureBox
        Me.PeriodsMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAddPeriod = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEditPeriod = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeletePeriod = New System.Windows.Forms.ToolStripMenuItem
        Me.picHelp = New System.Windows.Forms.PictureBox
        Me.picNetwork = New System.Windows.Forms.PictureBox
        Me.lblSection = New System.Windows.Forms.Label
        Me.PrintPreview = New System.Windows.Forms.PrintPreviewDialog
        Me.PrintDialog = New System.Windows.Forms.PrintDialog
        Me.LogMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuDeleteLog = New System.Windows.Forms.ToolStripMenuItem
        Me.timerDoErrorMessages = New System.Windows.Forms.Timer(Me.components)
        CType(Me.picFlower, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PopMenu.SuspendLayout()
        CType(Me.picBuy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PeriodsMenu.SuspendLayout()
        CType(Me.picHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picNetwork, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LogMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'picFlower
        '
        Me.picFlower.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picFlower.Image = My.Resources.Resources.BodyFlower
        Me.picFlower.Location = New System.Drawing.Point(350, 9)
        Me.picFlower.Name = "picFlower"
        Me.picFlower.Size = New System.Drawing.Size(60, 57)
        Me.picFlower.TabIndex = 0
        Me.picFlower.TabStop = False
        Me.picFlower.Tag = "Permanent"
        Me.MainToolTips.SetToolTip(Me.picFlower, "Exit Cynodex")
        '
        'timerKillMe
        '
        Me.timerKillMe.Interval = 500
        '
        'picLogo
        '
        Me.picLogo.ContextMenuStrip = Me.PopMenu
        Me.picLogo.Image = My.Resources.Resources.BodyTitle
        Me.picLogo.Location = New System.Drawing.Point(12, 9)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(200, 57)
        Me.picLogo.TabIndex = 8
        Me.picLogo.TabStop = False
        Me.picLogo.Tag = "Permanent"
        '
        'PopMenu
        '
        Me.PopMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UserMenu})
        Me.PopMenu.Name = "ContextMenuStrip1"
        Me.PopMenu.Size = New System.Drawing.Size(168, 48)
        '
        'UserMenu
        '
        Me.UserMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuResetInfoScreens, Me.mnuResetDisclaimer, Me.mnuShowDisclaimerNow, Me.mnuResetLastUpdateCheckDay, Me.mnuResetLastRegistrationDay, Me.mnuResetLastVoteDay, Me.mnuResetLastUpdateOfferedDay, Me.mnuDownloadUpgrade})
        Me.UserMenu.Name = "UserMenu"
        Me.UserMenu.Size = New System.Drawing.Size(167, 22)
        Me.UserMenu.Text = "Cynodex User Menu"
        '
        'mnuResetInfoScreens
        '
        Me.mnuResetInfoScreens.Image = My.Resources.Resources.MenuFlower
        Me.mnuResetInfoScreens.Name = "mnuResetInfoScreens"
        Me.mnuResetInfoScreens.Size = New System.Drawing.Size(250, 22)
        Me.mnuResetInfoScreens.Text = "Reset my info screens"
        '
        'mnuResetDisclaimer
        '
        Me.mnuResetDisclaimer.Image = My.Resources.Resources.MenuFlower
        Me.mnuResetDisclaimer.Name = "mnuResetDisclaimer"
        Me.mnuResetDisclaimer.Size = New System.Drawing.Size(250, 22)
        Me.mnuResetDisclaimer.Text = "Reset disclaimer shown at startup"
        '
        'mnuShowDisclaimerNow
        '
        Me.mnuShowDisclaimerNow.Image = My.Resources.Resources.MenuFlower
        Me.mnuShowDisclaimerNow.Name = "mnuShowDisclaimerNow"
        Me.mnuShowDisclaimerNow.Size = New System.Drawing.Size(250, 22)
        Me.mnuShowDisclaimerNow.Text = "Show disclaimer now"
        '
        'mnuResetLastUpdateCheckDay
        '
        Me.mnuResetLastUpdateCheckDay.Image = My.Resources.Resources.MenuFlower
        Me.mnuResetLastUpdateCheckDay.Name = "mnuResetLastUpdateCheckDay"
        Me.mnuResetLastUpdateCheckDay.Size = New System.Drawing.Size(250, 22)
        Me.mnuResetLastUpdateCheckDay.Text = "Reset last update check date"
        '
        'mnuResetLastRegistrationDay
        '
        Me.mnuResetLastRegistrationDay.Image = My.Resources.Resources.MenuFlower
        Me.mnuResetLastRegistrationDay.Name = "mnuResetLastRegistrationDay"
        Me.mnuResetLastRegistrationDay.Size = New System.Drawing.Size(250, 22)
        Me.mnuResetLastRegistrationDay.Text = "Reset last registration day"
        Me.mnuResetLastRegistrationDay.Visible = False
        '
        'mnuResetLastVoteDay
        '
        Me.mnuResetLastVoteDay.Image = My.Resources.Resources.MenuFlower
        Me.mnuResetLastVoteDay.Name = "mnuResetLastVoteDay"
        Me.mnuResetLastVoteDay.Size = New System.Drawing.Size(250, 22)
        Me.mnuResetLastVoteDay.Text = "Reset last vote day"
        Me.mnuResetLastVoteDay.Visible = False
        '
        'mnuResetLastUpdateOfferedDay
        '
        Me.mnuResetLastUpdateOfferedDay.Image = My.Resources.Resources.MenuFlower
        Me.mnuResetLastUpdateOfferedDay.Name = "mnuResetLastUpdateOfferedDay"
        Me.mnuResetLastUpdateOfferedDay.Size = New System.Drawing.Size(250, 22)
        Me.mnuResetLastUpdateOfferedDay.Text = "Reset last update offered date"
        '
        'mnuDownloadUpgrade
        '
        Me.mnuDownloadUpgrade.Image = My.Resources.Resources.MenuFlower
        Me.mnuDownloadUpgrade.Name = "mnuDownloadUpgrade"
        Me.mnuDownloadUpgrade.Size = New System.Drawing.Size(250, 22)
        Me.mnuDownloadUpgrade.Text = "Download latest version"
        '
        'MainToolTips
        '
        Me.MainToolTips.AutoPopDelay = 20000
        Me.MainToolTips.InitialDelay = 500
        Me.MainToolTips.IsBalloon = True
        Me.MainToolTips.OwnerDraw = True
        Me.MainToolTips.ReshowDelay = 100
        '
        'picBuy
        '
        Me.picBuy.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picBuy.Image = My.Resources.Resources.ButtonBuy
        Me.picBuy.Location = New System.Drawing.Point(372, 218)
        Me.picBuy.Name = "picBuy"
        Me.picBuy.Size = New System.Drawing.Size(16, 16)
        Me.picBuy.TabIndex = 271
        Me.picBuy.TabStop = False
        Me.MainToolTips.SetToolTip(Me.picBuy, "Click here to buy Cynodex now")
        Me.picBuy.Visible = False
        '
        'PeriodsMenu
        '
        Me.PeriodsMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddPeriod, Me.mnuEditPeriod, Me.mnuDeletePeriod})
        Me.PeriodsMenu.Name = "PeriodsMenu"
        Me.PeriodsMenu.Size = New System.Drawing.Size(145, 70)
        '
        'mnuAddPeriod
        '
        Me.mnuAddPeriod.Image = My.Resources.Resources.LinkRecordAdd
        Me.mnuAddPeriod.Name = "mnuAddPeriod"
        Me.mnuAddPeriod.Size = New System.Drawing.Size(144, 22)
        Me.mnuAddPeriod.Text = "Add Period"
        '
        'mnuEditPeriod
        '
        Me.mnuEditPeriod.Image = My.Resources.Resources.LinkRecordEdit
        Me.mnuEditPeriod.Name = "mnuEditPeriod"
        Me.mnuEditPeriod.Size = New System.Drawing.Size(144, 22)
        Me.mnuEditPeriod.Text = "Edit Period"
        '
        'mnuDeletePeriod
        '
        Me.mnuDeletePeriod.Image = My.Resources.Resources.LinkRecordDelete
        Me.mnuDeletePeriod.Name = "mnuDeletePeriod"
        Me.mnuDeletePeriod.Size = New System.Drawing.Size(144, 22)
        Me.mnuDeletePeriod.Text = "Delete Period"
        '
        'picHelp
        '
        Me.picHelp.Image = My.Resources.Resources.ButtonWeb
        Me.picHelp.Location = New System.Drawing.Point(351, 218)
        Me.picHelp.Name = "picHelp"
        Me.picHelp.Size = New System.Drawing.Size(16, 16)
        Me.picHelp.TabIndex = 270
        Me.picHelp.TabStop = False
        Me.picHelp.Visible = False
        '
        'picNetwork
        '
        Me.picNetwork.Image = My.Resources.Resources.ButtonPC
        Me.picNetwork.Location = New System.Drawing.Point(392, 218)
        Me.picNetwork.Name = "picNetwork"
        Me.picNetwork.Size = New System.Drawing.Size(16, 16)
        Me.picNetwork.TabIndex = 272
        Me.picNetwork.TabStop = False
        Me.picNetwork.Visible = False
        '
        'lblSection
        '
        Me.lblSection.ForeColor = System.Drawing.Color.Purple
        Me.lblSection.Location = New System.Drawing.Point(218, 40)
        Me.lblSection.Name = "lblSection"
        Me.lblSection.Size = New System.Drawing.Size(126, 18)
        Me.lblSection.TabIndex = 273
        Me.lblSection.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PrintPreview
        '
        Me.PrintPreview.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreview.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreview.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreview.Enabled = True
        Me.PrintPreview.Icon = CType(resources.GetObject("PrintPreview.Icon"), System.Drawing.Icon)
        Me.PrintPreview.Name = "PrintPreview"
        Me.PrintPreview.Visible = False
        '
        'PrintDialog
        '
        Me.PrintDialog.AllowCurrentPage = True
        Me.PrintDialog.AllowSelection = True
        Me.PrintDialog.AllowSomePages = True
        '
        'LogMenu
        '
        Me.LogMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeleteLog})
        Me.LogMenu.Name = "LogMenu"
        Me.LogMenu.Size = New System.Drawing.Size(131, 26)
        '
        'mnuDeleteLog
        '
        Me.mnuDeleteLog.Image = My.Resources.Resources.MenuFlower
        Me.mnuDeleteLog.Name = "mnuDeleteLog"
        Me.mnuDeleteLog.Size = New System.Drawing.Size(130, 22)
        Me.mnuDeleteLog.Text = "Delete Log"
        '
        'timerDoErrorMessages
        '
        Me.timerDoErrorMessages.Interval = 5000
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(424, 250)
        Me.Controls.Add(Me.lblSection)
        Me.Controls.Add(Me.picBuy)
        Me.Controls.Add(Me.picHelp)
        Me.Controls.Add(Me.picNetwork)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.picFlower)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MainForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Cynodex"
        Me.TopMost = True
        CType(Me.picFlower, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PopMenu.ResumeLayout(False)
        CType(Me.picBuy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PeriodsMenu.ResumeLayout(False)
        CType(Me.picHelp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picNetwork, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LogMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Handles clauses attach only through WithEvents fields; assigning a new instance moves the
    ''' handlers to it.
    ''' </summary>
    Friend WithEvents picFlower As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Ticks every 500 ms, but InitializeComponent never enables it.
    ''' </summary>
    Friend WithEvents timerKillMe As System.Windows.Forms.Timer
    ''' <summary>
    ''' Right-clicking the logo opens PopMenu, its ContextMenuStrip. The logo and picFlower both
    ''' carry the Tag "Permanent".
    ''' </summary>
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' InitializeComponent gives tip text only to picFlower and picBuy. AutoPopDelay keeps a tip up
    ''' for as long as 20 seconds.
    ''' </summary>
    Friend WithEvents MainToolTips As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Its Name is "ContextMenuStrip1", not "PopMenu", so any lookup by Name must use that string.
    ''' Its only item is UserMenu, which holds eight drop-down entries.
    ''' </summary>
    Friend WithEvents PopMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents UserMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuResetInfoScreens As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' InitializeComponent attaches this menu to no control, so it appears only when assigned as a
    ''' ContextMenuStrip or shown directly.
    ''' </summary>
    Friend WithEvents PeriodsMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAddPeriod As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditPeriod As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeletePeriod As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuResetDisclaimer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShowDisclaimerNow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents picHelp As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Sits between picHelp at x 351 and picNetwork at x 392 in a row of 16x16 icons at y 218. All
    ''' three start hidden.
    ''' </summary>
    Friend WithEvents picBuy As System.Windows.Forms.PictureBox
    Friend WithEvents picNetwork As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' A purple label between the logo and picFlower. It starts with no text.
    ''' </summary>
    Friend WithEvents lblSection As System.Windows.Forms.Label
    ''' <summary>
    ''' This item and mnuResetLastVoteDay stay in UserMenu's drop-down but hidden until Visible is
    ''' set True.
    ''' </summary>
    Friend WithEvents mnuResetLastRegistrationDay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuResetLastVoteDay As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Not added to Controls; with Visible False it appears only as a separate dialog.
    ''' </summary>
    Friend WithEvents PrintPreview As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDialog As System.Windows.Forms.PrintDialog
    Friend WithEvents mnuDownloadUpgrade As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Like PeriodsMenu, InitializeComponent attaches it to no control.
    ''' </summary>
    Friend WithEvents LogMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuDeleteLog As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Ticks every 5000 ms once enabled; InitializeComponent leaves it off.
    ''' </summary>
    Friend WithEvents timerDoErrorMessages As System.Windows.Forms.Timer
    Friend WithEvents mnuResetLastUpdateOfferedDay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuResetLastUpdateCheckDay As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' These are not WithEvents and InitializeComponent never creates them, so they stay Nothing
    ''' until assigned. Their handlers need AddHandler.
    ''' </summary>
    Private lblMain1 As Label
    Private lblMain2 As Label
    Private lblMain3 As Label
    Private lblMain4 As Label
    Private lblMain5 As Label
    Private lblMain6 As Label
    Private lblMain7 As Label
    Private lblMain8 As Label
    Private lstMain1 As ListBox
    Private cmbMain1 As ComboBox
    Private cmbMain2 As ComboBox
    Private cmbMain3 As ComboBox
    Private txtMain1 As TextBox
    Private txtMain2 As TextBox
    Private txtMain3 As TextBox
    Private chkMain1 As CheckBox
    Private chkMain2 As CheckBox
    Private chkMain3 As CheckBox
    Private chkMain4 As CheckBox

    ''' <summary>
    ''' Defaults to 0 until assigned.
    ''' </summary>
    Private m_RecordToEdit As Integer
    Private m_CurrentFormStyle As MainFormStyles
    ''' <summary>
    ''' Nothing until assigned, since it is declared without New.
    ''' </summary>
    Private m_CalendarDatesSelected As List(Of DateTime)
    ''' <summary>
    ''' Nothing until assigned or ReDim'd, so indexing it before then throws.
    ''' </summary>
    Private m_CalendarDatesInfo() As String
    ''' <summary>
    ''' Defaults to DateTime.MinValue until a month is assigned.
    ''' </summary>
    Private m_CalendarMonthShown As DateTime
    Private m_InfoScreenCounter As Integer

    ''' <summary>
    ''' Nothing until assigned, since it is declared without New.
    ''' </summary>
    Friend MyDialog As MyDialogBox

End Class
