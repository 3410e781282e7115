' Each Build method lays out one screen of the main form by reusing a shared set of controls
' (lblMain1 to lblMain8, txtMain1 to txtMain3, chkMain1 to chkMain4, cmbMain1, lstMain1) through
' the Build helpers. Show set to True fills the controls and attaches click or change handlers,
' and most sections route several controls to the one ButtonsClicked handler. Sections with an
' Else branch detach those same handlers when called with False, so the reused controls do not
' pile up subscriptions. When biorhythm or period data cannot be produced, the method shows a
' critical message, resets m_CurrentFormStyle to Uninitialised and switches to the Welcome screen.
#Region "Imports"

Imports System.Security.Cryptography
Imports Microsoft.Win32

#End Region


Partial Public Class MainForm
  Inherits System.Windows.Forms.Form


#Region "Build Forms"


  ''' <summary>
  ''' Before the first biorhythm visit it hands off to ShowFirstVisitInformation. After that it
  ''' builds a calculator from Globals.GetDOB and shows four prediction bars with two voting links.
  ''' </summary>
  Private Sub BuildBiorhythms(ByVal Show As Boolean)

    If Show Then

      If Not My.PersistantSettings.FirstBiorhythm Then
        ' user will be asked if this is their first visit

        ShowFirstVisitInformation()
      Else
        ' user has entered their date of birth and has choice of biorhythms

        Dim MyCalculator As New BiorhythmCalculator(Globals.GetDOB)

        ' If the status check fails, the style is reset and the form switches to Welcome. Exit Sub
        ' then skips every AddHandler below, so the later False call's RemoveHandler lines find
        ' nothing attached, which RemoveHandler quietly allows.
        If Not MyCalculator.GetStatus OrElse MyCalculator Is Nothing Then
          MyDialog.ShowCriticalMessage("I am unable to calculate your biorhythms" & vbCrLf & "please call Cynodex on " & My.MySettings.Default.CynodexTelephone & ".")
          m_CurrentFormStyle = MainFormStyles.Uninitialised
          SetForm(MainFormStyles.Welcome)

          Exit Sub
        End If

        MainToolTips.SetToolTip(picFlower, " Back to Predictions ")
        ' BuildSectionLinks fills lblMain1 onwards in order, taking one caption and one tooltip
        ' from matching positions in the two arrays. Here "Inaccurate" lands on lblMain1 and
        ' "Accurate" on lblMain2.
        BuildSectionLinks(New String() {"Inaccurate", "Accurate"}, New String() {"Click to vote today's biorhythm prediction as inaccurate", "Click to vote today's biorhythm prediction as accurate"})

        ' The vote links show only while LastVote is not today, which allows one vote a day. The
        ' footer on lblMain7 follows the same visibility.
        lblMain1.Visible = Not (My.PersistantSettings.LastVote = Today)       ' last vote not today
        lblMain2.Visible = lblMain1.Visible

        ' Each bar starts with width 0 and is passed its prediction value through GrowButton. In
        ' the format, "\%" is a literal percent sign, so the value is not multiplied by 100: 72
        ' becomes " Mind 72%", but 0 becomes " Mind %" because "##" prints no digits for zero.
        BuildLabel(lblMain3, "lblMindBiorhythm", New Size(0, 28), New Point(12, 89), Color.White, Color.Blue, "", 10, ContentAlignment.MiddleLeft, My.Resources.ENGTTTMindBiorhythm, Cursors.Default)
        GrowButton(lblMain3, MyCalculator.MindBiorhythmPrediction, MyCalculator.MindBiorhythmPrediction.ToString(" Mind ##\%"))

        BuildLabel(lblMain4, "lblMaleBiorhythm", New Size(0, 28), New Point(12, 121), Color.White, Color.Green, "", 10, ContentAlignment.MiddleLeft, My.Resources.ENGTTTMaleBiorhythm, Cursors.Default)
        GrowButton(lblMain4, MyCalculator.MaleBiorhythmPrediction, MyCalculator.MaleBiorhythmPrediction.ToString(" Male ##\%"))

        BuildLabel(lblMain5, "lblIntuitionBiorhythm", New Size(0, 28), New Point(12, 153), Color.White, Color.OrangeRed, "", 10, ContentAlignment.MiddleLeft, My.Resources.ENGTTTIntuitionBiorhythm, Cursors.Default)
        GrowButton(lblMain5, MyCalculator.IntuitionBiorhythmPrediction, MyCalculator.IntuitionBiorhythmPrediction.ToString(" Intuition ##\%"))

        ' The average bar uses the resource tooltip only when My.Settings.WAN is set and a fixed
        ' phrase otherwise. IIf returns Object, hence the ToString.
        BuildLabel(lblMain6, "lblAverage", New Size(0, 28), New Point(12, 185), Color.White, Color.DarkOrange, "", 10, ContentAlignment.MiddleLeft, IIf(My.Settings.WAN, My.Resources.ENGTTTAverageBiorhythm, "Your average biorhythm").ToString, Cursors.Default)
        GrowButton(lblMain6, MyCalculator.AverageBiorhythmPrediction, MyCalculator.AverageBiorhythmPrediction.ToString(" Average ##\%"))

        BuildSectionFooterLabel(lblMain7, "Vote on the accuracy of this prediction using the buttons above ...")
        lblMain7.Visible = lblMain1.Visible
        ' Handlers are attached last, only on the fully built path, so the early exits above leave
        ' nothing subscribed.
        AddHandler lblMain1.Click, AddressOf ButtonsClicked
        AddHandler lblMain2.Click, AddressOf ButtonsClicked

      End If

    Else

      ' Leaving the section detaches the voting handlers. This is harmless on the first-visit
      ' path, where they were never attached.
      RemoveHandler lblMain1.Click, AddressOf ButtonsClicked
      RemoveHandler lblMain2.Click, AddressOf ButtonsClicked

    End If

  End Sub
  ''' <summary>
  ''' Sets up the compatibility screen with two name boxes, pre-filling the first with
  ''' Globals.GetUser.
  ''' </summary>
  Private Sub BuildCompatibility(ByVal Show As Boolean)

    If Show Then

      MainToolTips.SetToolTip(picFlower, " Back to Extras ")
      BuildLabel(lblMain1, "lblInstructions", New Size(220, 140), New Point(12, 79), Globals.MyColourInformation, Color.Transparent, My.Resources.ENGPanelCompatibility, 8, ContentAlignment.TopLeft, "", Cursors.Default)
      BuildTitleLabel(lblMain2, "lblFirstNickname", New Size(180, 13), New Point(220, 93), "Your name")
      BuildTitleLabel(lblMain3, "lblSecondNickname", New Size(180, 13), New Point(220, 133), "Partner's name")

      BuildTextBox(txtMain1, New Point(220, 108), "", "")
      BuildTextBox(txtMain2, New Point(220, 148), "", "")

      txtMain1.Text = Globals.GetUser
      ' Focus calls run bottom to top so the upper empty box wins. With a user name present, focus
      ' goes to the partner box; with none, it ends on txtMain1.
      If txtMain2.Text = "" Then txtMain2.Focus()
      If txtMain1.Text = "" Then txtMain1.Focus()

    End If

  End Sub
  ''' <summary>
  ''' Offers Print and Preview links on lblMain1 and lblMain2, both sent to ButtonsClicked, with the
  ''' explanation on lblMain4.
  ''' </summary>
  Private Sub BuildDataReport(ByVal Show As Boolean)

    If Show Then

      MainToolTips.SetToolTip(picFlower, " Back to Predictions ")
      BuildSectionLinks(New String() {"Print", "Preview"}, New String() {"Print the data report", "Preview the data report"})
      BuildInfoLabel(lblMain4, "lblInfo", New Size(400, 120), New Point(12, 94), My.Resources.ENGDataReport, ContentAlignment.TopLeft, "")

      BuildSectionFooterLabel(lblMain5, "Click print, preview or the flower when finished ...")
      AddHandler lblMain1.Click, AddressOf ButtonsClicked
      AddHandler lblMain2.Click, AddressOf ButtonsClicked

    End If

  End Sub
  ''' <summary>
  ''' Shows the disclaimer text in the reused text box, turning it into a scrolling multi-line box
  ''' of fixed size.
  ''' </summary>
  Private Sub BuildDisclaimer(ByVal Show As Boolean)

    If Show Then

      MainToolTips.SetToolTip(picFlower, " Please read the disclaimer and tick the box ")

      BuildTextBox(txtMain1, New Point(12, 80), My.Resources.ENGDisclaimer, "Cynodex Disclaimer")
      ' These property settings come after BuildTextBox, so they override whatever layout it
      ' applied for a single-line box.
      txtMain1.Multiline = True
      txtMain1.Size = New Size(410, 134)
      txtMain1.TextAlign = HorizontalAlignment.Left
      txtMain1.ScrollBars = ScrollBars.Vertical
      txtMain1.ForeColor = Globals.MyColourInformation

    End If

  End Sub
  ''' <summary>
  ''' Extras menu with three links. The first two are hidden unless My.Settings.WAN is set, while
  ''' System Information on lblMain3 always shows.
  ''' </summary>
  Private Sub BuildExtras(ByVal Show As Boolean)

    If Show Then

      MainToolTips.SetToolTip(picFlower, " Main Menu ")
      BuildSectionLinks(New String() {"Compatibility", "Software", "System Information"}, New String() {"Test you and your partners compatibility", "Recommended software", "View your system information"})
      BuildInfoLabel(lblMain4, "lblInfo", New Size(400, 120), New Point(12, 94), My.Resources.ENGPanelExtras, ContentAlignment.TopLeft, "")
      lblMain1.Visible = My.Settings.WAN
      lblMain2.Visible = My.Settings.WAN

      AddHandler lblMain1.Click, AddressOf ButtonsClicked
      AddHandler lblMain2.Click, AddressOf ButtonsClicked
      AddHandler lblMain3.Click, AddressOf ButtonsClicked

    Else

      RemoveHandler lblMain1.Click, AddressOf ButtonsClicked
      RemoveHandler lblMain2.Click, AddressOf ButtonsClicked
      RemoveHandler lblMain3.Click, AddressOf ButtonsClicked

    End If

  End Sub
  ''' <summary>
  ''' Shows the logs screen: a combo of log entries in UK date format above a list box that
  ''' RefreshLog fills.
  ''' </summary>
  Private Sub BuildLog(ByVal Show As Boolean)

    If Show Then

      MainToolTips.SetToolTip(picFlower, " Back to Options ")
      BuildCombo(cmbMain1, New Size(150, 21), New Point(148, 66), Color.White, Globals.MyLog.GetLogList(Log.ListTypes.UKDateFormat), 0)
      BuildListBox(lstMain1, "lstLogs", New Size(404, 132), New Point(12, 84), Nothing, "", Cursors.Default)

      lstMain1.ContextMenuStrip = LogMenu

      ' Selects the last combo entry. An empty list gives Count - 1 = -1, which leaves nothing
      ' selected. Setting the index here runs no RefreshLog yet, because that handler is attached
      ' only further down.
      cmbMain1.SelectedIndex = cmbMain1.Items.Count - 1
      BuildSectionFooterLabel(lblMain3, "Please click the flower when finished ...")

      ' RefreshLog is called once directly, with a placeholder sender and empty arguments, to fill
      ' the list for the initial selection. Later changes in the combo then reach it through
      ' SelectedIndexChanged.
      RefreshLog(New Object, EventArgs.Empty)

      AddHandler cmbMain1.SelectedIndexChanged, AddressOf RefreshLog

    Else

      RemoveHandler cmbMain1.SelectedIndexChanged, AddressOf RefreshLog

    End If

  End Sub
  ''' <summary>
  ''' Options screen with three links, four preference check boxes, a logs-to-keep box and a version
  ''' link, all wired to handlers that the Else branch removes again.
  ''' </summary>
  Private Sub BuildOptions(ByVal Show As Boolean)

    If Show Then

      MainToolTips.SetToolTip(picFlower, " Main Menu ")
      MainToolTips.SetToolTip(picLogo, "Right-click here for user menu")

      BuildSectionLinks(New String() {"User Information", "Register Cynodex", "View Logs"}, New String() {"Your details", "Register this copy of Cynodex", "View your Cynodex logs"})
      BuildCheckBox(chkMain1, "chkCynodexDatabank", "Allow Cynodex to anonymously add your period data to Cynodex's databank.", New Point(20, 100), "Add your data to Cynodex's databank")
      BuildCheckBox(chkMain2, "chkShowCalendarBorder", "Tick this box to show a day border around all Cynodex calendars.", New Point(20, 120), "With this ticked all calendar dates have a blue border")
      BuildCheckBox(chkMain3, "chkControlLogs", "Tick this box to limit the log numbers.", New Point(20, 140), "Click to choose the number of logs to keep.")
      BuildLinkLabel(lblMain4, "lblHowMany", New Point(230, 141), "Number of logs to keep", "")
      BuildTextBox(txtMain1, New Point(350, 141), My.PersistantSettings.LogsToKeep.ToString, "Logs to keep")
      BuildCheckBox(chkMain4, "chkAllowErrorReporting", "Tick this box to allow the reporting of errors back to Cynodex development.", New Point(20, 160), "Click to allow remote error reporting.")

      txtMain1.Width = 30
      chkMain1.Checked = My.PersistantSettings.AllowDataCollection
      chkMain2.Checked = My.PersistantSettings.ShowCalendarBorder
      ' A LogsToKeep of zero or more counts as limited and ticks the box, so 0 ticks it while -1
      ' leaves it clear. The count label and text box below are visible only when it is ticked.
      chkMain3.Checked = (My.PersistantSettings.LogsToKeep >= 0)
      chkMain4.Checked = My.PersistantSettings.AllowErrorReporting

      lblMain4.Visible = chkMain3.Checked
      txtMain1.Visible = chkMain3.Checked
      BuildLinkLabel(lblMain6, "lblVersion", New Point(12, 220), "Version " & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString, Globals.GetVersionToolTipText)
      ' The version link shows a hand cursor only when LastUpdate is not today. IIf yields Object,
      ' so CType converts it back to a Cursor.
      lblMain6.Cursor = CType(IIf(My.PersistantSettings.LastUpdate <> Today, Cursors.Hand, Cursors.Default), Cursor)

      AddHandler lblMain1.Click, AddressOf ButtonsClicked
      AddHandler lblMain2.Click, AddressOf ButtonsClicked
      AddHandler lblMain3.Click, AddressOf ButtonsClicked
      AddHandler lblMain6.Click, AddressOf VersionClicked
      ' Check-box clicks share ButtonsClicked with the links, so that handler tells them apart by
      ' sender.
      AddHandler chkMain1.Click, AddressOf ButtonsClicked
      AddHandler chkMain2.Click, AddressOf ButtonsClicked
      AddHandler chkMain3.Click, AddressOf ButtonsClicked
      AddHandler chkMain4.Click, AddressOf ButtonsClicked


    Else

      RemoveHandler lblMain1.Click, AddressOf ButtonsClicked
      RemoveHandler lblMain2.Click, AddressOf ButtonsClicked
      RemoveHandler lblMain3.Click, AddressOf ButtonsClicked
      RemoveHandler lblMain6.Click, AddressOf VersionClicked
      RemoveHandler chkMain1.Click, AddressOf ButtonsClicked
      RemoveHandler chkMain2.Click, AddressOf ButtonsClicked
      RemoveHandler chkMain3.Click, AddressOf ButtonsClicked
      RemoveHandler chkMain4.Click, AddressOf ButtonsClicked

    End If

  End Sub
  ''' <summary>
  ''' Builds the predictions menu and period list. It first makes sure Globals.MyMenses exists,
  ''' loading it from the data file or creating and saving a new one.
  ''' </summary>
  Private Sub BuildPredictions(ByVal Show As Boolean)

    If Show Then

      ' Make sure that the menses class has been instantiated
      If Globals.MyMenses Is Nothing Then
        ' DeserialiseMe is expected to set Globals.MyMenses. Only if it is still Nothing
        ' afterwards is a fresh instance made for the same data file and written out at once.
        Menses.DeserialiseMe(My.Settings.MyDataFile)
        If Globals.MyMenses Is Nothing Then
          Globals.MyMenses = New Menses(My.Settings.MyDataFile)
          Globals.MyMenses.SerialiseMe()
        End If
      End If

      ' Same fallback as for biorhythms: message, style reset to Uninitialised, then Welcome, with
      ' no handlers attached.
      If Globals.MyMenses Is Nothing Then
        MyDialog.ShowCriticalMessage("I am unable to calculate your period data" & vbCrLf & "please call Cynodex on " & My.MySettings.Default.CynodexTelephone & ".")
        m_CurrentFormStyle = MainFormStyles.Uninitialised
        SetForm(MainFormStyles.Welcome)

        Exit Sub
      End If

      ' Calculate runs before any period figures or the period list are read below.
      Globals.MyMenses.Calculate()
      MainToolTips.SetToolTip(picFlower, " Main Menu ")
      ' The tooltips for Periods, Fertility and Data Report depend on PeriodsRecorded > 1. With
      ' one period recorded, each explains that two are needed.
      BuildSectionLinks(New String() {"Biorhythms", "Periods", "Fertility", "Data Report"}, _
     New String() {"Your daily biorhythm for today." & vbCrLf & Globals.UKDate(Now, Globals.DisplayStyles.FullDate), _
                   IIf(Menses.PeriodsRecorded > 1, "Your period predictions", "At least two periods need to be recorded" & vbCrLf & "before period predictions can be made").ToString, _
                   IIf(Menses.PeriodsRecorded > 1, "Your fertility predictions", "At least two periods need to be recorded" & vbCrLf & "before fertility predictions can be made").ToString, _
                   IIf(Menses.PeriodsRecorded > 1, "Report on your data", "At least two periods need to be recorded" & vbCrLf & "before a data report can be produced").ToString})

      ' Below two periods, the Periods, Fertility and Data Report links (lblMain2 to lblMain4)
      ' drop the hand cursor. Their Click handlers are still attached below.
      If Menses.PeriodsRecorded < 2 Then
        lblMain2.Cursor = Cursors.Default
        lblMain3.Cursor = Cursors.Default
        lblMain4.Cursor = Cursors.Default
      End If

      BuildInfoLabel(lblMain5, "lblInstructions", New Size(196, 122), New Point(220, 90), My.Resources.ENGPanelPredictions, ContentAlignment.TopLeft, "")
      BuildListBox(lstMain1, "lstPeriodDetails", New Size(176, 118), New Point(12, 90), Globals.MyMenses.GetPeriodList, "", Cursors.Hand)
      lstMain1.ForeColor = Globals.MyColourTitle
      ' This tooltip is then overwritten by the Select Case for counts below 3. With 0 periods it
      ' reads "Click 'Add' to add period data", with 2 it reads "Your period data", and from 3 up
      ' the text set here stays.
      MainToolTips.SetToolTip(lstMain1, IIf(Menses.PeriodsRecorded > 0, "Your period data", "Click 'Add' to add period data").ToString)

      Select Case Menses.PeriodsRecorded
        Case Is < 1                             ' up to users to record information
          MainToolTips.SetToolTip(lstMain1, "Click 'Add' to add period data")
        Case Is < 3                             ' tell the user what they've done
          MainToolTips.SetToolTip(lstMain1, "Your period data")
      End Select
      lstMain1.ContextMenuStrip = PeriodsMenu

      BuildImageLabel(lblMain6, "lblAddPeriod", 0, My.Resources.LinkRecordAdd, New Point(12, 218), "Add", "Click to add a new period record")
      BuildImageLabel(lblMain7, "lblEditPeriod", 0, My.Resources.LinkRecordEdit, New Point(68, 218), "Edit", "Click to edit the currently selected period record")
      BuildImageLabel(lblMain8, "lblDeletePeriod", 0, My.Resources.LinkRecordDelete, New Point(120, 218), "Delete", "Click to delete the currently selected period record")

      ' Runs the list-click handler once with a placeholder sender, so whatever it updates matches
      ' the freshly filled list before any real click.
      PeriodListClicked(New Object, EventArgs.Empty)

      AddHandler lblMain1.Click, AddressOf ButtonsClicked
      AddHandler lblMain2.Click, AddressOf ButtonsClicked
      AddHandler lblMain3.Click, AddressOf ButtonsClicked
      AddHandler lblMain4.Click, AddressOf ButtonsClicked
      AddHandler lblMain5.Click, AddressOf ButtonsClicked
      AddHandler lblMain6.Click, AddressOf ButtonsClicked
      AddHandler lblMain7.Click, AddressOf ButtonsClicked
      AddHandler lblMain8.Click, AddressOf ButtonsClicked
      AddHandler lstMain1.Click, AddressOf PeriodListClicked
      ' The list's context-menu items for add, edit and delete share ButtonsClicked with the image
      ' links above.
      AddHandler mnuAddPeriod.Click, AddressOf ButtonsClicked
      AddHandler mnuEditPeriod.Click, AddressOf ButtonsClicked
      AddHandler mnuDeletePeriod.Click, AddressOf ButtonsClicked

    Else

      RemoveHandler lblMain1.Click, AddressOf ButtonsClicked
      RemoveHandler lblMain2.Click, AddressOf ButtonsClicked
      RemoveHandler lblMain3.Click, AddressOf ButtonsClicked
      RemoveHandler lblMain4.Click, AddressOf ButtonsClicked
      RemoveHandler lblMain5.Click, AddressOf ButtonsClicked
      RemoveHandler lblMain6.Click, AddressOf ButtonsClicked
      RemoveHandler lblMain7.Click, AddressOf ButtonsClicked
      RemoveHandler lblMain8.Click, AddressOf ButtonsClicked
      RemoveHandler lstMain1.Click, AddressOf PeriodListClicked
      RemoveHandler mnuAddPeriod.Click, AddressOf ButtonsClicked
      RemoveHandler mnuEditPeriod.Click, AddressOf ButtonsClicked
      RemoveHandler mnuDeletePeriod.Click, AddressOf ButtonsClicked

    End If

  End Sub
  ''' <summary>
  ''' Registration screen. The flower tooltip reads "Back to Options" while trial days remain and
  ''' "Exit Cynodex" once none are left.
  ''' </summary>
  Private Sub BuildRegistration(ByVal Show As Boolean)

    If Show Then

      MainToolTips.SetToolTip(picFlower, IIf(Globals.TrialDaysRemaining > 0, " Back to Options ", " Exit Cynodex ").ToString)

      BuildLabel(lblMain1, "lblInstructions", New Size(200, 150), New Point(12, 79), Globals.MyColourInformation, Color.Transparent, "", 8, ContentAlignment.TopLeft, "", Cursors.Default)
      BuildTitleLabel(lblMain2, "lblEmail", New Size(180, 13), New Point(220, 93), "Email Address")
      BuildTitleLabel(lblMain3, "lblLicenceKey", New Size(180, 13), New Point(220, 133), "Licence Key")
      BuildTitleLabel(lblMain4, "lblUnlockCode", New Size(180, 13), New Point(220, 173), "Unlock Code")

      BuildTextBox(txtMain1, New Point(220, 108), Globals.GetEmail, "")
      BuildTextBox(txtMain2, New Point(220, 148), Globals.GetLicence, "")
      BuildTextBox(txtMain3, New Point(220, 188), Globals.GetUnlock, "")

      ' Focus calls run bottom to top so the topmost empty box ends up focused. With the email
      ' filled and both other boxes empty, focus lands on txtMain2.
      If txtMain3.Text = "" Then txtMain3.Focus()
      If txtMain2.Text = "" Then txtMain2.Focus()
      If txtMain1.Text = "" Then txtMain1.Focus()

      AddHandler txtMain1.TextChanged, AddressOf CheckRegistrationInput
      AddHandler txtMain2.TextChanged, AddressOf CheckRegistrationInput
      AddHandler txtMain3.TextChanged, AddressOf CheckRegistrationInput

      ' Handlers are attached first and then the check runs once directly, so the pre-filled
      ' values are judged before the user types anything.
      CheckRegistrationInput(New Object, EventArgs.Empty)

    Else

      RemoveHandler txtMain1.TextChanged, AddressOf CheckRegistrationInput
      RemoveHandler txtMain2.TextChanged, AddressOf CheckRegistrationInput
      RemoveHandler txtMain3.TextChanged, AddressOf CheckRegistrationInput

    End If

  End Sub
  ''' <summary>
  ''' Shows the recommended-software text as one clickable label, with a hand cursor and
  ''' ButtonsClicked attached.
  ''' </summary>
  Private Sub BuildSoftware(ByVal Show As Boolean)

    If Show Then

      MainToolTips.SetToolTip(picFlower, " Back to Extras ")
      BuildInfoLabel(lblMain1, "lblSupport", New Size(400, 144), New Point(12, 70), My.Resources.ENGPanelSoftware, ContentAlignment.TopLeft, "")

      lblMain1.Cursor = Cursors.Hand
      AddHandler lblMain1.Click, AddressOf ButtonsClicked

    Else

      RemoveHandler lblMain1.Click, AddressOf ButtonsClicked

    End If

  End Sub
  Private Sub BuildSystemInformation(ByVal Show As Boolean)

    If Show Then

      MainToolTips.SetToolTip(picFlower, " Back to Extras ")
      Dim sInfo, sCaptions As String
      Dim MyInfo As Microsoft.VisualBasic.Devices.ComputerInfo = My.Computer.Info

      ' Captions and values are built as two parallel newline-separated blocks. An installed UI
      ' culture of en-US is shown as the fixed UK English text, and any other culture by its name.
      sCaptions = "Operating System" & vbCrLf & _
                 "Platform" & vbCrLf & _
                 "Version" & vbCrLf & _
                 "Licence Number" & vbCrLf & _
                 "Current Culture" & vbCrLf & _
                 "Total Physical Memory" & vbCrLf & _
                 "Available Physical Memory" & vbCrLf & _
                 "Total Virtual Memory" & vbCrLf & _
                 "Available Virtual Memory"

      ' Each line here must stay in the same order as the captions in sCaptions, because the two
      ' labels sit side by side. Memory is bytes / 1048576, and "#0,000" forces at least four
      ' digits: 8589934592 bytes gives "8,192 Mb", and 536870912 bytes gives "0,512 Mb".
      sInfo = MyInfo.OSFullName & vbCrLf & _
              MyInfo.OSPlatform & vbCrLf & _
              MyInfo.OSVersion & vbCrLf & _
              My.PersistantSettings.WindowsLicenceKey & vbCrLf & _
              IIf(MyInfo.InstalledUICulture.ToString = "en-US", "en-UK English, United Kingdom", MyInfo.InstalledUICulture.ToString).ToString & vbCrLf & _
              (MyInfo.TotalPhysicalMemory / 1048576).ToString("#0,000 \M\b") & vbCrLf & _
              (MyInfo.AvailablePhysicalMemory / 1048576).ToString("#0,000 \M\b") & vbCrLf & _
              (MyInfo.TotalVirtualMemory / 1048576).ToString("#0,000 \M\b") & vbCrLf & _
              (MyInfo.AvailableVirtualMemory / 1048576).ToString("#0,000 \M\b")

      ' The captions label is 150 wide at x 12, so its right-aligned text ends exactly where the
      ' values label starts at x 162.
      BuildInfoLabel(lblMain1, "lblSystemInfo", New Size(150, 130), New Point(12, 90), sCaptions, ContentAlignment.TopRight, "")
      lblMain1.ForeColor = Globals.MyColourTitle

      BuildInfoLabel(lblMain2, "lblSystemInfo", New Size(250, 130), New Point(162, 90), sInfo, ContentAlignment.TopLeft, "")
      lblMain2.ForeColor = Globals.MyColourInformation

      ' Only the local reference is cleared here. lblSection then gets this screen's title
      ' directly.
      MyInfo = Nothing
      lblSection.Text = "System Information"

    End If

  End Sub


#End Region


End Class
