Imports System.Drawing
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Cynodex
Imports Style = Cynodex.MainForm.MainFormStyles
Imports PS = Cynodex.My.PersistantSettings

''' <summary>
''' The program's window as its users have it: its own thread with a message loop, where every
''' step of a test runs. My.Forms.MainForm, the default instance Globals uses, is that thread's.
''' </summary>
Friend Module Screen
	Private Pump As Control
	Private ReadOnly UiErrors As New List(Of Exception)
	Friend Const Any As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

	Private Sub Start()
		If Pump IsNot Nothing Then Return
		PointAtThisMachine()
		Dim ready As New ManualResetEvent(False)
		Dim t As New Thread(Sub()
								Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
								AddHandler Application.ThreadException, Sub(s, e) UiErrors.Add(e.Exception)
								Pump = New Control()
								Dim h = Pump.Handle
								ready.Set()
								Application.Run()
							End Sub) With {.IsBackground = True}
		t.SetApartmentState(ApartmentState.STA)
		t.Start()
		ready.WaitOne()
	End Sub

	''' <summary>
	''' No outside host: ping, update page (nothing listens on port 1) and mail all point at this
	''' machine, as stubs/start.sh points the program's settings file.
	''' </summary>
	Friend Sub PointAtThisMachine()
		Dim S = Cynodex.My.MySettings.Default
		S("PingHost") = "127.0.0.1"
		S("SMTPHost") = "127.0.0.1"
		S("UpdatePage") = "http://127.0.0.1:1/bin/versional.php?atom="
		Net.WebRequest.DefaultWebProxy = Nothing
	End Sub

	''' <summary>Runs f on the program's thread; fails after ms, closing any window left open.</summary>
	Friend Function Ui(Of T)(f As Func(Of T), Optional ms As Integer = 30000) As T
		Start()
		Dim result As T, err As Exception = Nothing
		Dim ar = Pump.BeginInvoke(CType(Sub()
											Try
												result = f()
											Catch ex As Exception
												err = ex
											End Try
										End Sub, MethodInvoker))
		If Not ar.AsyncWaitHandle.WaitOne(ms) Then
			Pump.BeginInvoke(CType(AddressOf CloseDialogs, MethodInvoker))
			Assert.Fail("the program's thread did not answer within " & ms & " ms")
		End If
		If err IsNot Nothing Then Throw New TargetInvocationException(err)
		If UiErrors.Count > 0 Then
			Dim e = UiErrors(0)
			UiErrors.Clear()
			Throw New TargetInvocationException(e)
		End If
		Return result
	End Function

	Friend Sub Ui(a As Action, Optional ms As Integer = 30000)
		Ui(Function()
			   a()
			   Return 0
		   End Function, ms)
	End Sub

	Private Sub CloseDialogs()
		For Each f In Application.OpenForms.Cast(Of Form).ToArray()
			If Not TypeOf f Is MainForm Then f.Close()
		Next
	End Sub

	Private Shown As MainForm

	''' <summary>The default instance, shown (and so loaded, once) first when it is not.</summary>
	Friend Function Main() As MainForm
		Dim f = Cynodex.My.MyProject.Forms.MainForm
		If Not f.Visible Then
			f.Show()
			f.timerDoErrorMessages.Enabled = False
			Shown = f
		End If
		Return f
	End Function

	''' <summary>
	''' Hidden between tests, so that tests finding the program's windows by name on the display
	''' (CynodexRunTests) find only their own.
	''' </summary>
	Friend Sub Hide()
		Ui(Sub()
			   If Shown IsNot Nothing AndAlso Not Shown.IsDisposed Then Shown.Hide()
		   End Sub)
	End Sub

	Friend Function Field(o As Object, name As String) As Object
		Return o.GetType().GetField(name, Any).GetValue(o)
	End Function

	''' <summary>A control of the screen shown, by its Name.</summary>
	Friend Function Ctl(name As String) As Control
		Dim c = Main().Controls.Cast(Of Control).FirstOrDefault(Function(x) x.Name = name)
		Assert.True(c IsNot Nothing, "no " & name & " on " & Main().lblSection.Text)
		Return c
	End Function

	Friend Sub Show(s As Style)
		GetType(MainForm).GetMethod("SetForm", Any).Invoke(Main(), {s})
	End Sub

	Friend Function Current() As Style
		Return CType(Field(Main(), "m_CurrentFormStyle"), Style)
	End Function

	''' <summary>A click as the user's: the control's own Click, through its handlers.</summary>
	Friend Sub Click(c As Control)
		GetType(Control).GetMethod("OnClick", Any).Invoke(c, {EventArgs.Empty})
	End Sub

	Friend Sub ClickLink(name As String)
		Dim c = Ctl(name)
		Assert.True(c.Visible, name & " is hidden")
		Click(c)
	End Sub

	Friend Function Flower() As String
		Return Main().MainToolTips.GetToolTip(Main().picFlower)
	End Function

	''' <summary>
	''' Starts a on the program's thread, where it opens a modal window, and runs handle there until
	''' handle has found that window and dealt with it (True); then waits for a to end.
	''' </summary>
	Friend Sub Modal(a As Action, handle As Func(Of Boolean))
		Dim done As New ManualResetEvent(False), err As Exception = Nothing
		Pump.BeginInvoke(CType(Sub()
								   Try
									   a()
								   Catch ex As Exception
									   err = ex
								   Finally
									   done.Set()
								   End Try
							   End Sub, MethodInvoker))
		Dim handled = False, deadline = DateTime.Now.AddSeconds(30)
		Do Until handled OrElse DateTime.Now > deadline
			Thread.Sleep(100)
			handled = Ui(handle)
		Loop
		Assert.True(handled, "no window opened")
		Assert.True(done.WaitOne(30000), "the step did not end after its window")
		If err IsNot Nothing Then Throw New TargetInvocationException(err)
	End Sub

	''' <summary>Answers the MyDialogBox that a opens with the button named; returns its message.</summary>
	Friend Function Answer(a As Action, button As String) As String
		Dim message As String = Nothing
		Modal(a, Function()
					 Dim d = Main().MyDialog
					 If d Is Nothing OrElse Not d.Visible Then Return False
					 message = d.lblMessage.Text
					 CType(d.Controls(button), Button).PerformClick()
					 Return True
				 End Function)
		Return message
	End Function

	Friend Function SettingsLines() As String()
		Return File.ReadAllLines(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Cynodex", "Settings.txt"))
	End Function

	''' <summary>The period records, put straight into a new data set.</summary>
	Friend Sub SetPeriods(ParamArray starts() As Date)
		Dim m As New Menses(Cynodex.My.MySettings.Default.MyDataFile)
		Dim list = CType(Field(m, "m_Periods"), List(Of PeriodUnit))
		For Each s In starts
			list.Add(New PeriodUnit(s, s.AddDays(4)))
		Next
		PS.PeriodsRecorded = starts.Length
		m.Calculate()
		Globals.MyMenses = m
	End Sub

	''' <summary>Every 28 days back from the start of last month.</summary>
	Friend Function Starts(n As Integer) As Date()
		Dim last = New Date(Today.Year, Today.Month, 1).AddMonths(-1)
		Return Enumerable.Range(0, n).Select(Function(i) last.AddDays(-28 * (n - 1 - i))).ToArray()
	End Function

	Friend Const UserKey = "HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\User"
	Friend Const LicenceKey = "HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\Licence"

	''' <summary>Today's log, as the program wrote it.</summary>
	Friend Function TodaysLog() As String
		Return File.ReadAllText(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Cynodex", "Logs", Today.ToString("yyyyMMdd") & ".log"))
	End Function

	''' <summary>A mouse click on the Data Entry calendar, in the middle of the day's cell.</summary>
	Friend Sub ClickDay(d As Date)
		Dim cell = Array.FindIndex(CType(Field(Main(), "m_CalendarDatesInfo"), String()), Function(c) c.StartsWith(d.ToString("dd/MM/yyyy")))
		Assert.True(cell >= 0, d & " is not on the calendar")
		GetType(Control).GetMethod("OnMouseClick", Any).Invoke(Main(), {New MouseEventArgs(MouseButtons.Left, 1, 27 + (cell Mod 7) * 30, 111 + (cell \ 7) * 19, 0)})
	End Sub

	''' <summary>The periods a data file holds, read back by the program, as "dd/MM-dd/MM" each.</summary>
	Friend Function Saved(file As String) As String
		Menses.DeserialiseMe(file)
		Return String.Join(" ", Enumerable.Range(0, PS.PeriodsRecorded).Select(Function(i) Globals.MyMenses.GetPeriodDateArray(i)).
			Select(Function(l) l.First().ToString("dd/MM") & "-" & l.Last().ToString("dd/MM")))
	End Function
End Module

<Collection("Cynodex")>
Public Class ScreenTests
	Implements IDisposable

	Public Sub New()
		' No first-visit screens, nothing to register today, no error reports to offer; saved too,
		' as the start of a new window (after ExitFlowerSavesAndCloses) reads them back.
		PS.FirstMain = True : PS.FirstBiorhythm = True : PS.FirstPeriods = True : PS.FirstFertility = True : PS.FirstUserInformation = True
		PS.DisclaimerRead = True : PS.LastRegistration = Today : PS.AllowErrorReporting = False
		PS.Save()
		Ui(Sub() Main())
		Globals.MyStatus = Globals.ApplicationStatus.AllOK
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Hide()
	End Sub

	' Every section from the main menu's links, and the flower back each time.
	<Fact>
	Public Sub MainMenuOpensEverySectionAndTheFlowerLeadsBack()
		SetPeriods(Starts(3))
		My.Computer.Registry.SetValue(UserKey, "DateOfBirth", "01/02/1990")
		Ui(Sub()
			   Cynodex.My.MySettings.Default.WAN = True
			   Show(Style.Welcome)
			   For Each menu In {({"Predictions", "Biorhythms", "Biorhythm Predictions", "Periods", "Period Predictions", "Fertility", "Fertility Predictions", "Data Report", "Data Report"}),
								 ({"Extras", "Compatibility", "Compatibility", "Software", "Software", "System Information", "System Information"}),
								 ({"Options", "User Information", "User Information", "Register Cynodex", "Registration", "View Logs", "Logs"})}
				   ClickLink("lbl" & menu(0))
				   Assert.Equal(menu(0), Main().lblSection.Text)
				   For i = 1 To menu.Length - 1 Step 2
					   ClickLink("lbl" & menu(i))
					   Assert.Equal(menu(i + 1), Main().lblSection.Text)
					   Assert.Equal(" Back to " & menu(0) & " ", Flower())
					   Click(Main().picFlower)
					   Assert.Equal(menu(0), Main().lblSection.Text)
				   Next
				   Assert.Equal(" Main Menu ", Flower())
				   Click(Main().picFlower)
				   Assert.Equal(Style.Welcome, Current())
			   Next
		   End Sub, 120000)
	End Sub

	' With fewer than two periods the Periods link has no hand and does nothing.
	<Fact>
	Public Sub WithOnePeriodThePeriodsLinkDoesNothing()
		SetPeriods(Starts(1))
		Ui(Sub()
			   Show(Style.Predictions)
			   Click(Ctl("lblPeriods"))
			   Assert.Equal(Style.Predictions, Current())
		   End Sub)
	End Sub

	' Each first-visit screen once; its flower leads on to the section, which then opens at once.
	<Fact>
	Public Sub FirstVisitsShowTheirInfoScreenOnce()
		SetPeriods(Starts(3))
		My.Computer.Registry.SetValue(UserKey, "DateOfBirth", "01/02/1990")
		PS.FirstMain = False : PS.FirstBiorhythm = False : PS.FirstPeriods = False : PS.FirstFertility = False : PS.FirstUserInformation = False
		Ui(Sub()
			   For Each s In {Style.Welcome, Style.Biorhythm_Predictions, Style.Period_Predictions, Style.Fertility_Predictions, Style.User_Information}
				   Show(s)
				   Assert.Equal(Style.Uninitialised, Current())
				   Assert.Equal(If(s = Style.Welcome, " Main Menu ", " " & s.ToString().Replace("_", " ") & " "), Flower())
				   Click(Main().picFlower)
				   Assert.Equal(s, Current())
				   Show(s)
				   Assert.Equal(s, Current())
			   Next
		   End Sub, 60000)
		Assert.Subset(New HashSet(Of String)(SettingsLines()), New HashSet(Of String)({"FirstMain=True", "FirstBiorhythm=True", "FirstPeriods=True", "FirstFertility=True", "FirstUserInformation=True"}))
	End Sub

	' A period added, edited (list menu) and deleted (asked first) on the Data Entry calendar,
	' each change saved to the data file and its backup.
	<Fact>
	Public Sub PeriodsAreAddedEditedAndDeleted()
		Dim old = Starts(2), day10 = New Date(Today.Year, Today.Month, 10)
		SetPeriods(old)
		Dim both = Function(expected As String)
					   Assert.Equal(expected, Saved(Cynodex.My.MySettings.Default.MyDataFile))
					   Assert.Equal(expected, Saved(Cynodex.My.MySettings.Default.MyBackUpDataFile))
					   Return 0
				   End Function
		Dim was = String.Join(" ", old.Select(Function(d) d.ToString("dd/MM") & "-" & d.AddDays(4).ToString("dd/MM")))
		Ui(Sub()
			   Show(Style.Predictions)
			   ClickLink("lblAddPeriod")
			   Assert.Equal(Style.Data_Entry, Current())
			   ClickDay(day10.AddDays(3))
			   ClickDay(day10)
			   ClickLink("lblSave")
			   Assert.Equal(Style.Predictions, Current())
		   End Sub)
		both(was & " 10/" & day10.ToString("MM") & "-13/" & day10.ToString("MM"))
		Ui(Sub()
			   Show(Style.Predictions)
			   Dim list = CType(Field(Main(), "lstMain1"), ListBox)
			   list.SelectedIndex = 2
			   Click(list)
			   Main().mnuEditPeriod.PerformClick()
			   Assert.Equal(4, CType(Field(Main(), "m_CalendarDatesSelected"), List(Of Date)).Count)
			   ClickDay(day10.AddDays(1))
			   ClickDay(day10.AddDays(2))
			   ClickLink("lblSave")
		   End Sub)
		both(was & " 11/" & day10.ToString("MM") & "-12/" & day10.ToString("MM"))
		For Each button In {"butNo", "butYes"}
			Ui(Sub()
				   Show(Style.Predictions)
				   Dim list = CType(Field(Main(), "lstMain1"), ListBox)
				   list.SelectedIndex = 2
				   Click(list)
			   End Sub)
			Assert.Equal("Are you sure you want to delete the selected period record?", Answer(Sub() ClickLink("lblDeletePeriod"), button))
		Next
		both(was)
		' After that Yes, a question closed by its title bar answers nothing: no log is deleted.
		Dim log = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Cynodex", "Logs", "20200101.log")
		File.WriteAllText(log, "old" & vbLf)
		Ui(Sub()
			   Show(Style.Logs)
			   CType(Field(Main(), "cmbMain1"), ComboBox).SelectedIndex = 0
		   End Sub)
		Modal(Sub() Main().mnuDeleteLog.PerformClick(), Function()
															If Not Main().MyDialog.Visible Then Return False
															Main().MyDialog.Close()
															Return True
														End Function)
		Assert.True(File.Exists(log))
	End Sub

	' Today's biorhythms from the date of birth, and one vote a day, logged.
	<Fact>
	Public Sub BiorhythmsFromTheBirthDateTakeOneVoteADay()
		My.Computer.Registry.SetValue(UserKey, "DateOfBirth", Today.AddDays(-10000).ToString("dd/MM/yyyy"))
		PS.LastVote = Nothing
		Ui(Sub()
			   Show(Style.Biorhythm_Predictions)
			   Assert.Equal({" Mind 18%", " Male 83%", " Intuition 18%", " Average 40%"},
							{"lblMindBiorhythm", "lblMaleBiorhythm", "lblIntuitionBiorhythm", "lblAverage"}.Select(Function(n) Ctl(n).Text))
			   ClickLink("lblAccurate")
			   Assert.False(Ctl("lblInaccurate").Visible Or Ctl("lblAccurate").Visible)
			   Show(Style.Biorhythm_Predictions)
			   Assert.False(Ctl("lblInaccurate").Visible Or Ctl("lblAccurate").Visible)
		   End Sub)
		Assert.Contains("LastVote=" & Today.ToString(), SettingsLines())
		Assert.Contains("Biorhythm prediction voted accurate: Mind (18%)  Male (83%)  Intuition (18%)  Average (40%)", TodaysLog())
	End Sub

	' The report previewed (its document's pages hold whole entries while they fit, the same at
	' each printing) and printed through the print dialog (a PDF of those pages from cups-pdf).
	<Fact>
	Public Sub ReportPreviewsAndPrints()
		' Without a printer Mono's preview hangs: fail at once instead (build.sh starts cupsd).
		Assert.True(Printing.PrinterSettings.InstalledPrinters.Count > 0, "no printer: start cupsd with the cups-pdf printer PDF")
		SetPeriods(Starts(21))
		Dim doc As Printing.PrintDocument = Nothing
		Ui(Sub() Show(Style.Data_Report))
		Modal(Sub() ClickLink("lblPreview"),
			  Function()
				  If Not Main().PrintPreview.Visible Then Return False
				  doc = Main().PrintPreview.Document
				  Main().PrintPreview.Close()
				  Return True
			  End Function)
		Assert.Equal("Cynodex Data Report", doc.DocumentName)
		For Each time In {1, 2}
			Assert.Equal(2, Ui(Function()
								   Dim pc As New Printing.PreviewPrintController()
								   doc.PrintController = pc
								   doc.Print()
								   Return pc.GetPreviewPageInfo().Length
							   End Function))
		Next
		' cups-pdf writes to PDF in the home that the password file gives the user.
		Dim pdfs = Path.Combine(File.ReadAllLines("/etc/passwd").Select(Function(l) l.Split(":"c)).First(Function(f) f(0) = Environment.UserName)(5), "PDF")
		Dim before = If(Directory.Exists(pdfs), Directory.GetFiles(pdfs), {})
		Modal(Sub() ClickLink("lblPrint"),
			  Function()
				  Dim d = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Owner Is Main() AndAlso f.AcceptButton IsNot Nothing)
				  If d Is Nothing Then Return False
				  CType(d.AcceptButton, Button).PerformClick()
				  Return True
			  End Function)
		Dim pdf As String = Nothing, deadline = DateTime.Now.AddSeconds(30)
		Do Until DateTime.Now > deadline
			Thread.Sleep(250)
			pdf = If(Directory.Exists(pdfs), Directory.GetFiles(pdfs, "*.pdf").Except(before).FirstOrDefault(), Nothing)
			If pdf IsNot Nothing AndAlso File.ReadAllText(pdf).TrimEnd().EndsWith("%%EOF") Then Exit Do
		Loop
		Assert.True(pdf IsNot Nothing, "no PDF printed in " & pdfs)
		Assert.Equal(2, System.Text.RegularExpressions.Regex.Matches(File.ReadAllText(pdf), "/Type\s*/Page[^s]").Count)
		File.Delete(pdf)
	End Sub

	' Each prediction calendar paints its own predictions, month by month.
	<Fact>
	Public Sub PredictionCalendarsPaintTheirPredictions()
		SetPeriods(Starts(3))
		Ui(Sub()
			   For Each c In {(Style.Period_Predictions, Menses.PredictionTypes.Periods, Color.FromArgb(255, 200, 200)),
							  (Style.Fertility_Predictions, Menses.PredictionTypes.Fertility, Color.FromArgb(200, 255, 200))}
				   Show(c.Item1)
				   ClickLink("lblNext Month")
				   Dim month = Today.AddMonths(1)
				   Assert.Equal(month.ToString("MMMM yyyy"), Ctl("lblMonth").Text)
				   Dim codes = Globals.MyMenses.GetCalendarData(month, c.Item2)
				   Assert.Contains(codes, Function(x) x(11) = "Y"c)
				   Dim bmp As New Bitmap(Main().Width, Main().Height)
				   Main().DrawToBitmap(bmp, New Rectangle(Point.Empty, bmp.Size))
				   For cell = 0 To 41
					   Assert.Equal(If(codes(cell)(11) = "Y"c, c.Item3, Color.White).ToArgb(), bmp.GetPixel(15 + (cell Mod 7) * 30, 105 + (cell \ 7) * 19).ToArgb())
				   Next
			   Next
		   End Sub)
	End Sub

	' The tool tips are owner drawn: the program draws their background, border and text.
	<Fact>
	Public Sub ToolTipsAreDrawn()
		Dim bmp As New Bitmap(120, 30)
		Ui(Sub()
			   Using g = Graphics.FromImage(bmp)
				   GetType(ToolTip).GetMethod("OnDraw", Any).Invoke(Main().MainToolTips, {New DrawToolTipEventArgs(g, Main(), Main().picFlower,
					   New Rectangle(0, 0, 120, 30), " Exit Cynodex ", Color.Yellow, Color.Black, Main().Font)})
			   End Using
		   End Sub)
		Dim colours = (From x In Enumerable.Range(0, 120) From y In Enumerable.Range(0, 30) Select bmp.GetPixel(x, y).ToArgb()).Distinct().ToList()
		Assert.Contains(Color.Yellow.ToArgb(), colours)
		Assert.True(colours.Count > 2, "no border or text drawn")
	End Sub

	' The Options check boxes saved as they are clicked, the log number when leaving.
	<Fact>
	Public Sub OptionsAreSaved()
		PS.AllowDataCollection = False : PS.ShowCalendarBorder = False : PS.LogsToKeep = -1
		Ui(Sub()
			   Show(Style.Options)
			   Assert.False(Ctl("lblHowMany").Visible)
			   Click(Ctl("chkCynodexDatabank"))
			   Click(Ctl("chkShowCalendarBorder"))
			   Click(Ctl("chkControlLogs"))
			   Assert.True(Ctl("lblHowMany").Visible)
		   End Sub)
		Assert.Subset(New HashSet(Of String)(SettingsLines()), New HashSet(Of String)({"AllowDataCollection=True", "ShowCalendarBorder=True", "LogsToKeep=0"}))
		Ui(Sub()
			   CType(Field(Main(), "txtMain1"), TextBox).Text = "7"
			   Click(Main().picFlower)
			   Assert.Equal(Style.Welcome, Current())
		   End Sub)
		Assert.Contains("LogsToKeep=7", SettingsLines())
	End Sub

	' Each entry stored as it is typed, the registration offered, and a wrong unlock code
	' leaves the copy unregistered.
	<Fact>
	Public Sub RegistrationStoresInputAndRefusesAWrongUnlockCode()
		PS.LastRegistration = Nothing
		For Each v In {"Key", "Unlock"}
			Registry.CurrentUser.CreateSubKey("Software\Contact Consultants\Cynodex\Licence").DeleteValue(v, False)
		Next
		Registry.CurrentUser.CreateSubKey("Software\Contact Consultants\Cynodex\User").DeleteValue("EmailAddress", False)
		Dim txt = Function(n As String) CType(Field(Main(), n), TextBox)
		Ui(Sub()
			   Main().picBuy.Visible = True
			   Show(Style.Registration)
			   txt("txtMain2").Text = "9a467MZ1"
		   End Sub)
		Assert.Equal("Do you want to send your registration Information to Cynodex?", Answer(Sub() txt("txtMain1").Text = "jane@example.org", "butNo"))
		Ui(Sub()
			   ' One wrong code gives no date at all, the other a wrong one: neither registers.
			   For Each code In {"ZZZZZZZZ", "eWcbno3C"}
				   txt("txtMain3").Text = code
				   Assert.NotEqual(Globals.ApplicationStatus.Registered, Globals.MyStatus)
			   Next
			   Assert.True(Main().picBuy.Visible)
		   End Sub)
		Assert.Equal({"jane@example.org", "9a467MZ1", "eWcbno3C"}, {
			My.Computer.Registry.GetValue(UserKey, "EmailAddress", ""), My.Computer.Registry.GetValue(LicenceKey, "Key", ""), My.Computer.Registry.GetValue(LicenceKey, "Unlock", "")})
	End Sub

	' The user menu opens on Options only; each reset is saved at once.
	<Fact>
	Public Sub UserMenuResetsAreSaved()
		PS.LastUpdate = Today : PS.LastUpdateOffered = Today
		Dim m = Ui(Function() Main())
		For Each c In {(m.mnuResetInfoScreens, {"FirstMain=False", "FirstUserInformation=False", "FirstPeriods=False", "FirstBiorhythm=False", "FirstFertility=False"}),
					   (m.mnuResetDisclaimer, {"DisclaimerRead=False"}),
					   (m.mnuResetLastUpdateCheckDay, {"LastUpdate=01/01/0001 00:00:00"}),
					   (m.mnuResetLastUpdateOfferedDay, {"LastOfferedUpdate=01/01/0001 00:00:00"})}
			Ui(Sub() c.Item1.PerformClick())
			Assert.Subset(New HashSet(Of String)(SettingsLines()), New HashSet(Of String)(c.Item2))
		Next
		Ui(Sub()
			   For Each s In {Style.Welcome, Style.Options}
				   Show(s)
				   m.PopMenu.Show(m.picLogo, New Point(5, 5))
				   Assert.Equal(s = Style.Options, m.PopMenu.Visible)
				   m.PopMenu.Close()
			   Next
		   End Sub)
	End Sub

	' The disclaimer's flower is its tick box: saved, and the main menu follows.
	<Fact>
	Public Sub DisclaimerFlowerAcceptsAndShowsTheMainMenu()
		PS.DisclaimerRead = False
		Ui(Sub()
			   Show(Style.Options)
			   Main().mnuShowDisclaimerNow.PerformClick()
			   Assert.Equal("Disclaimer", Main().lblSection.Text)
			   Click(Main().picFlower)
			   Assert.Equal(Style.Welcome, Current())
		   End Sub)
		Assert.Contains("DisclaimerRead=True", SettingsLines())
	End Sub

	' The flower on the main menu saves and quits (the next test gets a new window).
	<Fact>
	Public Sub ExitFlowerSavesAndCloses()
		SetPeriods(Starts(2))
		File.Delete(Cynodex.My.MySettings.Default.MyDataFile)
		Dim f = Ui(Function()
					   Show(Style.Welcome)
					   Assert.Equal(" Exit Cynodex ", Flower())
					   Click(Main().picFlower)
					   Return Main()
				   End Function)
		Dim deadline = DateTime.Now.AddSeconds(10)
		Do Until Ui(Function() f.IsDisposed) OrElse DateTime.Now > deadline
			Thread.Sleep(100)
		Loop
		Assert.True(f.IsDisposed, "still open")
		Assert.True(File.Exists(Cynodex.My.MySettings.Default.MyDataFile))
		Assert.EndsWith("Ending Cynodex" & Environment.NewLine, TodaysLog())
	End Sub
End Class
