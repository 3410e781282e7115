Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Build Forms "

    ''' <summary>
    ''' The main menu: three section links, each with its panel text underneath. First-time users
    ''' get the visit information instead.
    ''' </summary>
    Private Sub BuildWelcome(ByVal Show As Boolean)

        If Show Then

            If Not My.PersistantSettings.FirstMain Then
                ShowFirstVisitInformation()
                Exit Sub
            End If

            MainToolTips.SetToolTip(picFlower, " Exit Cynodex ")
            BuildSectionLinks(New String() {"Predictions", "Extras", "Options"}, New String() {"Your biorhythms, period and fertility predictions", "Compatibility, recommended software and system information", "Your details, registration, logs and settings"})
            ' One panel under each link: left, centred on 211 and right-aligned to 410.
            BuildInfoLabel(lblMain4, "lblInfo", New Size(126, 120), New Point(12, 94), My.Resources.ENGPanelMain1, ContentAlignment.TopLeft, "")
            BuildInfoLabel(lblMain5, "lblInfo", New Size(126, 120), New Point(148, 94), My.Resources.ENGPanelMain2, ContentAlignment.TopCenter, "")
            BuildInfoLabel(lblMain6, "lblInfo", New Size(126, 120), New Point(284, 94), My.Resources.ENGPanelMain3, ContentAlignment.TopRight, "")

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
    ''' Name, e-mail and date of birth, written to the registry User key on every change, so
    ''' nothing needs saving when the screen is left.
    ''' </summary>
    Private Sub BuildUserInformation(ByVal Show As Boolean)

        If Show Then

            If Not My.PersistantSettings.FirstUserInformation Then
                ShowFirstVisitInformation()
                Exit Sub
            End If

            MainToolTips.SetToolTip(picFlower, " Back to Options ")
            BuildInfoLabel(lblMain1, "lblInstructions", New Size(200, 140), New Point(12, 79), My.Resources.ENGPanelUserInformation, ContentAlignment.TopLeft, "")
            BuildTitleLabel(lblMain2, "lblName", New Size(180, 13), New Point(220, 83), "Your name")
            BuildTitleLabel(lblMain3, "lblEmail", New Size(180, 13), New Point(220, 123), "Email Address")
            BuildTitleLabel(lblMain4, "lblDateOfBirth", New Size(180, 13), New Point(220, 163), "Date of birth")
            BuildTextBox(txtMain1, New Point(220, 98), Globals.GetUser, "Your name")
            BuildTextBox(txtMain2, New Point(220, 138), Globals.GetEmail, "Your e-mail address")

            ' Days 01 to 31, the months, and the last 100 years with this one first.
            Dim Days(30), Months(11), Years(99) As String
            For Idx As Integer = 0 To 99
                If Idx < 31 Then Days(Idx) = (Idx + 1).ToString("00")
                If Idx < 12 Then Months(Idx) = MonthName(Idx + 1, True)
                Years(Idx) = (Today.Year - Idx).ToString
            Next
            ' The stored date of birth is "dd/MM/yyyy". Without one, or with a year outside the
            ' list, nothing is selected (BuildCombo ignores a negative index).
            Dim HasDOB As Boolean = IsDate(Globals.GetDOB)
            Dim DOB As Date
            If HasDOB Then DOB = CDate(Globals.GetDOB)
            BuildCombo(cmbMain1, New Size(44, 21), New Point(220, 178), Color.White, Days, IIf(HasDOB, DOB.Day - 1, -1))
            BuildCombo(cmbMain2, New Size(58, 21), New Point(268, 178), Color.White, Months, IIf(HasDOB, DOB.Month - 1, -1))
            BuildCombo(cmbMain3, New Size(70, 21), New Point(330, 178), Color.White, Years, IIf(HasDOB AndAlso Today.Year - DOB.Year < 100, Today.Year - DOB.Year, -1))

            AddHandler txtMain1.TextChanged, AddressOf SaveUserInformation
            AddHandler txtMain2.TextChanged, AddressOf SaveUserInformation
            AddHandler cmbMain1.SelectedIndexChanged, AddressOf SaveUserInformation
            AddHandler cmbMain2.SelectedIndexChanged, AddressOf SaveUserInformation
            AddHandler cmbMain3.SelectedIndexChanged, AddressOf SaveUserInformation

        Else

            RemoveHandler txtMain1.TextChanged, AddressOf SaveUserInformation
            RemoveHandler txtMain2.TextChanged, AddressOf SaveUserInformation
            RemoveHandler cmbMain1.SelectedIndexChanged, AddressOf SaveUserInformation
            RemoveHandler cmbMain2.SelectedIndexChanged, AddressOf SaveUserInformation
            RemoveHandler cmbMain3.SelectedIndexChanged, AddressOf SaveUserInformation

        End If

    End Sub

    ''' <summary>
    ''' A new period (m_RecordToEdit = -1) starts on this month with nothing selected; an edit
    ''' starts on its record's month with its days selected. Days are picked by clicking the
    ''' calendar.
    ''' </summary>
    Private Sub BuildDataEntry(ByVal Show As Boolean)

        ' GetPeriodDateArray gives Nothing for -1, so IIf may evaluate both sides safely.
        BuildCalendar(Show, "Click the first and then the last day of bleeding, then click Save.", _
                      IIf(m_RecordToEdit > -1, Globals.MyMenses.GetPeriodDateArray(m_RecordToEdit), New List(Of DateTime)))

        If Show Then

            BuildLinkLabel(lblMain5, "lblSave", New Point(232, 200), "Save", IIf(m_RecordToEdit > -1, "Save the changes to this period", "Save this new period").ToString)
            AddHandler lblMain5.Click, AddressOf ButtonsClicked
            AddHandler Me.MouseClick, AddressOf CalendarClicked

        Else

            RemoveHandler lblMain5.Click, AddressOf ButtonsClicked
            RemoveHandler Me.MouseClick, AddressOf CalendarClicked

        End If

    End Sub

    Private Sub BuildPeriods(ByVal Show As Boolean)

        If Show AndAlso Not My.PersistantSettings.FirstPeriods Then
            ShowFirstVisitInformation()
            Exit Sub
        End If
        BuildCalendar(Show, My.Resources.ENGPanelPeriods, New List(Of DateTime))

    End Sub

    Private Sub BuildFertility(ByVal Show As Boolean)

        If Show AndAlso Not My.PersistantSettings.FirstFertility Then
            ShowFirstVisitInformation()
            Exit Sub
        End If
        BuildCalendar(Show, My.Resources.ENGPanelFertility, New List(Of DateTime))

    End Sub

#End Region

#Region " Calendar "

    ''' <summary>
    ''' Periods, Fertility and Data Entry share one month calendar: a 7 by 6 grid of 30 by 19
    ''' pixel days from (12, 102), painted on the form under the day initials, with the month
    ''' and the back and on links above it and the panel text to its right.
    ''' </summary>
    Private Sub BuildCalendar(ByVal Show As Boolean, ByVal PanelText As String, ByVal DatesSelected As List(Of DateTime))

        If Show Then

            MainToolTips.SetToolTip(picFlower, " Back to Predictions ")
            BuildLinkLabel(lblMain1, "lblPrevious Month", New Point(12, 70), "< Back", "Show the month before")
            BuildLinkLabel(lblMain2, "lblNext Month", New Point(192, 70), "On >", "Show the month after")
            lblMain2.Left = 222 - lblMain2.Width
            BuildTitleLabel(lblMain3, "lblMonth", New Size(120, 13), New Point(57, 70), "")
            BuildInfoLabel(lblMain4, "lblInstructions", New Size(180, 100), New Point(232, 94), PanelText, ContentAlignment.TopLeft, "")

            ' The calendar opens on the month of the first selected day, or else on this month.
            m_CalendarDatesSelected = DatesSelected
            m_CalendarMonthShown = Today
            If DatesSelected.Count > 0 Then m_CalendarMonthShown = DatesSelected(0)
            ShowCalendar()

            AddHandler lblMain1.Click, AddressOf ButtonsClicked
            AddHandler lblMain2.Click, AddressOf ButtonsClicked
            AddHandler Me.Paint, AddressOf PaintCalendar

        Else

            RemoveHandler lblMain1.Click, AddressOf ButtonsClicked
            RemoveHandler lblMain2.Click, AddressOf ButtonsClicked
            RemoveHandler Me.Paint, AddressOf PaintCalendar
            ' Repaints the form without the grid.
            Me.Invalidate()

        End If

    End Sub

    ''' <summary>
    ''' Reads the shown month's day codes for the current section and repaints.
    ''' </summary>
    Private Sub ShowCalendar()

        Dim DataType As Menses.PredictionTypes = Menses.PredictionTypes.General
        If m_CurrentFormStyle = MainFormStyles.Period_Predictions Then DataType = Menses.PredictionTypes.Periods
        If m_CurrentFormStyle = MainFormStyles.Fertility_Predictions Then DataType = Menses.PredictionTypes.Fertility
        m_CalendarDatesInfo = Globals.MyMenses.GetCalendarData(m_CalendarMonthShown, DataType)
        lblMain3.Text = m_CalendarMonthShown.ToString("MMMM yyyy")
        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' The date of a cell: the first ten characters of its code, "dd/MM/yyyy".
    ''' </summary>
    Private Function CalendarDate(ByVal Cell As Integer) As Date
        Return Date.ParseExact(Mid(m_CalendarDatesInfo(Cell), 1, 10), "dd/MM/yyyy", Nothing)
    End Function

    ''' <summary>
    ''' Character 11 of a code picks the text brush (C this month, T today, H and F the months
    ''' either side), character 12 the fill (Y for extra data). Days being entered are filled
    ''' light blue.
    ''' </summary>
    Private Sub PaintCalendar(ByVal sender As Object, ByVal e As PaintEventArgs)

        Dim Centred As New StringFormat
        Centred.Alignment = StringAlignment.Center
        Centred.LineAlignment = StringAlignment.Center

        For Cell As Integer = 0 To 6
            e.Graphics.DrawString(Mid("MTWTFSS", Cell + 1, 1), MyStandardFont, New SolidBrush(MyColourTitle), New RectangleF(12 + Cell * 30, 86, 30, 16), Centred)
        Next

        For Cell As Integer = 0 To 41
            Dim Box As New Rectangle(12 + (Cell Mod 7) * 30, 102 + (Cell \ 7) * 19, 29, 18)
            Dim Code As String = m_CalendarDatesInfo(Cell)
            Dim Fill As Brush = MyBrushCalendarBackground
            If Mid(Code, 12, 1) = "Y" Then Fill = IIf(m_CurrentFormStyle = MainFormStyles.Fertility_Predictions, MyBrushCalendarFertility, MyBrushCalendarExtraData)
            If m_CalendarDatesSelected.Contains(CalendarDate(Cell)) Then Fill = MyBrushCalendarTodayNonCurrent
            e.Graphics.FillRectangle(Fill, Box)
            If My.PersistantSettings.ShowCalendarBorder Then e.Graphics.DrawRectangle(New Pen(MyColourLink), Box)
            e.Graphics.DrawString(CInt(Mid(Code, 1, 2)).ToString, MyStandardFont, _
                                  IIf(Mid(Code, 11, 1) = "C", MyBrushCalendarCurrent, IIf(Mid(Code, 11, 1) = "T", MyBrushCalendarTodayCurrent, MyBrushCalendarNonCurrent)), _
                                  Box, Centred)
        Next

    End Sub

    ''' <summary>
    ''' Data Entry only. A click after a single selected day selects every day from one to the
    ''' other, whichever way round; any other click starts again with the day clicked.
    ''' </summary>
    Private Sub CalendarClicked(ByVal sender As Object, ByVal e As MouseEventArgs)

        If e.X < 12 OrElse e.X >= 222 OrElse e.Y < 102 OrElse e.Y >= 216 Then Exit Sub
        Dim Clicked As Date = CalendarDate(((e.Y - 102) \ 19) * 7 + (e.X - 12) \ 30)
        Dim StartDay As Date = Clicked
        Dim EndDay As Date = Clicked

        If m_CalendarDatesSelected.Count = 1 Then
            If m_CalendarDatesSelected(0) < Clicked Then StartDay = m_CalendarDatesSelected(0) Else EndDay = m_CalendarDatesSelected(0)
        End If
        m_CalendarDatesSelected.Clear()
        Do Until StartDay > EndDay
            m_CalendarDatesSelected.Add(StartDay)
            StartDay = StartDay.AddDays(1)
        Loop
        Me.Invalidate()

    End Sub

#End Region

#Region " Handlers "

    ''' <summary>
    ''' Acts on the sender's Name. Section links are named "lbl" and their text; a link left
    ''' with the default cursor (too few periods) does nothing.
    ''' </summary>
    Private Sub ButtonsClicked(ByVal sender As Object, ByVal e As System.EventArgs)

        If TypeOf sender Is Label AndAlso sender.Cursor Is Cursors.Default Then Exit Sub
        ' Anything clicked on Options first saves what the screen shows, the log number included.
        If m_CurrentFormStyle = MainFormStyles.Options Then SaveOptions()

        Select Case sender.Name
            Case "lblBiorhythms" : SetForm(MainFormStyles.Biorhythm_Predictions)
            Case "lblPeriods" : SetForm(MainFormStyles.Period_Predictions)
            Case "lblFertility" : SetForm(MainFormStyles.Fertility_Predictions)
            Case "lblRegister Cynodex" : SetForm(MainFormStyles.Registration)
            Case "lblView Logs" : SetForm(MainFormStyles.Logs)
            Case "lblData Report", "lblCompatibility", "lblSoftware", "lblSystem Information", "lblUser Information", "lblPredictions", "lblExtras", "lblOptions"
                ' The other names are the style's name with spaces for underscores.
                SetForm(CType([Enum].Parse(GetType(MainFormStyles), Replace(Mid(sender.Name, 4), " ", "_")), MainFormStyles))

            Case "lblAddPeriod", "mnuAddPeriod"
                m_RecordToEdit = -1
                SetForm(MainFormStyles.Data_Entry)
            Case "lblEditPeriod", "mnuEditPeriod"
                m_RecordToEdit = lstMain1.SelectedIndex
                SetForm(MainFormStyles.Data_Entry)
            Case "lblDeletePeriod", "mnuDeletePeriod"
                MyDialog.ShowQuestionMessage("Are you sure you want to delete the selected period record?")
                If DialogResult <> Windows.Forms.DialogResult.Yes Then Exit Sub
                Globals.MyMenses.DeletePeriod(lstMain1.SelectedIndex)
                SetForm(MainFormStyles.Predictions)

            Case "lblPrevious Month", "lblNext Month"
                m_CalendarMonthShown = DateAdd(DateInterval.Month, IIf(sender.Name = "lblNext Month", 1, -1), m_CalendarMonthShown)
                ShowCalendar()
            Case "lblSave"
                If m_CalendarDatesSelected.Count = 0 Then
                    MyDialog.ShowInformationMessage("Please click the first and the last day of bleeding.")
                    Exit Sub
                End If
                If m_RecordToEdit = -1 Then
                    Globals.MyMenses.AddPeriod(m_CalendarDatesSelected(0), m_CalendarDatesSelected(m_CalendarDatesSelected.Count - 1))
                Else
                    Globals.MyMenses.EditPeriod(m_RecordToEdit, m_CalendarDatesSelected(0), m_CalendarDatesSelected(m_CalendarDatesSelected.Count - 1))
                End If
                SetForm(MainFormStyles.Predictions)

            Case "lblInaccurate", "lblAccurate"
                MyLog.Add("Biorhythm prediction voted " & Mid(sender.Name, 4).ToLower & ": " & My.PersistantSettings.Biorhythms)
                My.PersistantSettings.LastVote = Today
                My.PersistantSettings.Save()
                lblMain1.Visible = False
                lblMain2.Visible = False
                lblMain7.Visible = False

            Case "lblPrint", "lblPreview"
                Dim Report As New System.Drawing.Printing.PrintDocument
                Report.DocumentName = "Cynodex Data Report"
                AddHandler Report.BeginPrint, AddressOf StartReport
                AddHandler Report.PrintPage, AddressOf PrintReportPage
                If sender.Name = "lblPreview" Then
                    PrintPreview.Document = Report
                    PrintPreview.ShowDialog(Me)
                Else
                    PrintDialog.Document = Report
                    If PrintDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Report.Print()
                End If

            Case "chkControlLogs"
                lblMain4.Visible = chkMain3.Checked
                txtMain1.Visible = chkMain3.Checked

            Case "lblSupport" : OpenWebPage("http://www.cynodex.example/software")
        End Select

    End Sub

    ''' <summary>
    ''' Edit and Delete are usable only while a record is selected.
    ''' </summary>
    Private Sub PeriodListClicked(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim Selected As Boolean = lstMain1.SelectedIndex > -1
        lblMain7.Enabled = Selected
        lblMain8.Enabled = Selected
        mnuEditPeriod.Enabled = Selected
        mnuDeletePeriod.Enabled = Selected

    End Sub

    ''' <summary>
    ''' The version link checks for updates now, once a day and only online, then shows the
    ''' result in its tool tip.
    ''' </summary>
    Private Sub VersionClicked(ByVal sender As Object, ByVal e As System.EventArgs)

        If My.PersistantSettings.LastUpdate = Today OrElse Not My.Settings.WAN Then Exit Sub
        MyLog.Add("Update check asked for from the version link")
        m_Updates.CheckForUpdates()
        MyLog.Add("Update check " & IIf(My.PersistantSettings.LastUpdate = Today, "made", "failed").ToString)
        MainToolTips.SetToolTip(lblMain6, Globals.GetVersionToolTipText)
        lblMain6.Cursor = CType(IIf(My.PersistantSettings.LastUpdate <> Today, Cursors.Hand, Cursors.Default), Cursor)

    End Sub

    ''' <summary>
    ''' Stores each valid entry where GetEmail, GetLicence and GetUnlock read it. A valid e-mail
    ''' and licence key offer to send the registration, once a day; a valid unlock code runs the
    ''' unlock check. Typing the unlock code never offers the registration again.
    ''' </summary>
    Private Sub CheckRegistrationInput(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim EmailOK As Boolean = txtMain1.Text Like "?*@?*.?*" AndAlso Not txtMain1.Text Like "*[ ,;<>]*" AndAlso Not txtMain1.Text Like "*@*@*"
        Dim KeyOK As Boolean = txtMain2.Text Like My.Settings.LKorUCFormat
        Dim UnlockOK As Boolean = txtMain3.Text Like My.Settings.LKorUCFormat

        If EmailOK Then My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\User", "EmailAddress", txtMain1.Text)
        If KeyOK Then My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\Licence", "Key", txtMain2.Text)
        If UnlockOK Then My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\Licence", "Unlock", txtMain3.Text)

        If EmailOK AndAlso KeyOK AndAlso Not sender Is txtMain3 AndAlso My.PersistantSettings.LastRegistration <> Today Then RegisterMe()

        If UnlockOK AndAlso MyStatus <> ApplicationStatus.Registered Then
            Globals.CheckUnlockCode()
            If MyStatus = ApplicationStatus.Registered Then
                MyLog.Add("Cynodex registered")
                MyDialog.ShowInformationMessage("Thank you, this copy of Cynodex is now registered.")
                picBuy.Visible = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mails the registration as SendErrorMessages mails error reports. True when sent.
    ''' </summary>
    Private Function SendMessage(ByVal What As String) As Boolean

        Dim MyThreadEmail As New ThreadEmail
        AddHandler MyThreadEmail.ErrorOccurred, AddressOf Globals.SendErrMessage
        With MyThreadEmail
            .EmailTo = "Cynodex Registrations <registrations@mail.example>"
            .EmailFrom = GetUser() & " " & GetEmail() & " <devteam@mail.example>"
            .EmailSubject = "Cynodex " & What & " from " & GetUser()
            .SMTPHost = My.Settings.SMTPHost
            .SMTPTimeout = 20
            .SMTPUserName = "devteam@mail.example"
            .SMTPPassword = "<SMTP_PASSWORD>"
            .EmailMessage = "Cynodex " & What & ControlChars.CrLf & ControlChars.CrLf & _
                            "User: " & GetUser() & ControlChars.CrLf & _
                            "Email: " & GetEmail() & ControlChars.CrLf & _
                            "Users ID: " & GetID() & ControlChars.CrLf & _
                            "Licence key: " & GetLicence() & ControlChars.CrLf & ControlChars.CrLf & _
                            "Kindest regards" & ControlChars.CrLf & "Cynodex User"
        End With

        Dim Sent As Boolean = MyThreadEmail.SendEmail()
        MyLog.Add("The " & What & " was " & IIf(Sent, "", "not ").ToString & "sent to Cynodex.")
        Return Sent

    End Function

    ''' <summary>
    ''' The Options screen's check boxes and log number into the persistent settings; a negative
    ''' LogsToKeep keeps every log.
    ''' </summary>
    Private Sub SaveOptions()

        My.PersistantSettings.AllowDataCollection = chkMain1.Checked
        My.PersistantSettings.ShowCalendarBorder = chkMain2.Checked
        My.PersistantSettings.LogsToKeep = IIf(chkMain3.Checked, Math.Max(0, Val(txtMain1.Text)), -1)
        My.PersistantSettings.AllowErrorReporting = chkMain4.Checked
        My.PersistantSettings.Save()

    End Sub

    Private Sub SaveUserInformation(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The date of birth is only stored once day, month and year make a real date.
        Dim DOB As String = cmbMain1.Text & "/" & (cmbMain2.SelectedIndex + 1).ToString("00") & "/" & cmbMain3.Text
        With My.Computer.Registry
            .SetValue("HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\User", "Name", txtMain1.Text)
            .SetValue("HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\User", "EmailAddress", txtMain2.Text)
            If IsDate(DOB) Then .SetValue("HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\User", "DateOfBirth", DOB)
        End With

    End Sub

    Private Sub OpenWebPage(ByVal Address As String)

        Try
            ' Mono does not hand a web address to the browser itself, so it is given to xdg-open.
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                Process.Start("xdg-open", Address)
            Else
                Process.Start(Address)
            End If
        Catch ex As Exception When SendErrorMessage(ex)
        Catch ex As Exception
            MyDialog.ShowInformationMessage("I was unable to open " & Address)
        End Try

    End Sub

#End Region

#Region " Data Report "

    ''' <summary>
    ''' Runs before every print or preview, so the preview's own print button starts afresh.
    ''' </summary>
    Private Sub StartReport(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)

        Globals.MyQueue = Globals.MyMenses.GetPeriodsReport
        If Globals.MyQueue Is Nothing Then Globals.MyQueue = New Queue
        Globals.MyHeaderDone = False

    End Sub

    ''' <summary>
    ''' The header once, then whole entries, each part on its own line and a blank line after,
    ''' while they fit; the rest go on further pages.
    ''' </summary>
    Private Sub PrintReportPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim LineHeight As Single = Globals.MyListFont.GetHeight(e.Graphics)
        Dim Y As Single = e.MarginBounds.Top

        If Not Globals.MyHeaderDone Then
            e.Graphics.DrawString("Cynodex Data Report for " & GetUser() & ControlChars.CrLf & UKDate(Now, DisplayStyles.FullDate), Globals.MyListFont, Brushes.Black, e.MarginBounds.Left, Y)
            Y += LineHeight * 3
            Globals.MyHeaderDone = True
        End If

        Do While Globals.MyQueue.Count > 0
            Dim Parts() As String = Split(Globals.MyQueue.Peek.ToString, "|")
            If Y + LineHeight * Parts.Length > e.MarginBounds.Bottom Then Exit Do
            Globals.MyQueue.Dequeue()
            For Each Part As String In Parts
                e.Graphics.DrawString(Part, Globals.MyListFont, Brushes.Black, e.MarginBounds.Left, Y)
                Y += LineHeight
            Next
            Y += LineHeight
        Loop
        e.HasMorePages = Globals.MyQueue.Count > 0

    End Sub

#End Region

#Region " Designer Control Events "

    ''' <summary>
    ''' The flower acts on its tool tip of the moment. On the Disclaimer it is the box to tick.
    ''' </summary>
    Private Sub FlowerClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles picFlower.Click

        If m_CurrentFormStyle = MainFormStyles.Options Then SaveOptions()

        Select Case MainToolTips.GetToolTip(picFlower)
            Case " Main Menu " : SetForm(MainFormStyles.Welcome)
            Case " Back to Predictions " : SetForm(MainFormStyles.Predictions)
            Case " Back to Extras " : SetForm(MainFormStyles.Extras)
            Case " Back to Options " : SetForm(MainFormStyles.Options)
            Case " Biorhythm Predictions " : SetForm(MainFormStyles.Biorhythm_Predictions)
            Case " Fertility Predictions " : SetForm(MainFormStyles.Fertility_Predictions)
            Case " Period Predictions " : SetForm(MainFormStyles.Period_Predictions)
            Case " User Information " : SetForm(MainFormStyles.User_Information)
            Case " Exit Cynodex " : timerKillMe.Enabled = True
            Case " Please read the disclaimer and tick the box "
                ' The tick shows for a moment before the main menu follows.
                picFlower.Image = My.Resources.AgreeTicked
                picFlower.Refresh()
                Threading.Thread.Sleep(500)
                My.PersistantSettings.DisclaimerRead = True
                My.PersistantSettings.Save()
                SetForm(MainFormStyles.Welcome)
        End Select

    End Sub

    ''' <summary>
    ''' SetForm changes the section title after each build, so this shows the unticked box while
    ''' the Disclaimer shows and the flower everywhere else.
    ''' </summary>
    Private Sub SectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSection.TextChanged
        picFlower.Image = IIf(m_CurrentFormStyle = MainFormStyles.Disclaimer, My.Resources.AgreeUnticked, My.Resources.BodyFlower)
    End Sub

    Private Sub WebIconClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles picBuy.Click, picHelp.Click
        OpenWebPage(IIf(sender Is picBuy, "http://www.cynodex.example/buy", "http://www.cynodex.example/help").ToString)
    End Sub

    Private Sub UserMenuClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuResetInfoScreens.Click, mnuResetDisclaimer.Click, mnuResetLastUpdateCheckDay.Click, mnuResetLastUpdateOfferedDay.Click

        If sender Is mnuResetInfoScreens Then
            My.PersistantSettings.FirstMain = False
            My.PersistantSettings.FirstUserInformation = False
            My.PersistantSettings.FirstPeriods = False
            My.PersistantSettings.FirstBiorhythm = False
            My.PersistantSettings.FirstFertility = False
        End If
        If sender Is mnuResetDisclaimer Then My.PersistantSettings.DisclaimerRead = False
        If sender Is mnuResetLastUpdateCheckDay Then My.PersistantSettings.LastUpdate = Nothing
        If sender Is mnuResetLastUpdateOfferedDay Then My.PersistantSettings.LastUpdateOffered = Nothing
        My.PersistantSettings.Save()

    End Sub

    ''' <summary>
    ''' These routines already take an event's arguments; they are only joined here.
    ''' </summary>
    Private Sub RunExistingRoutines(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDownloadUpgrade.Click, mnuDeleteLog.Click, timerDoErrorMessages.Tick
        If sender Is mnuDownloadUpgrade Then DownloadUpgrade(sender, e)
        If sender Is mnuDeleteLog Then DeleteLog(sender, e)
        If sender Is timerDoErrorMessages Then SendErrorMessages(sender, e)
    End Sub

    ''' <summary>
    ''' MainToolTips is owner drawn, so its tips are drawn here.
    ''' </summary>
    Private Sub DrawToolTip(ByVal sender As Object, ByVal e As DrawToolTipEventArgs) Handles MainToolTips.Draw
        e.DrawBackground()
        e.DrawBorder()
        e.DrawText()
    End Sub

#End Region

End Class
