Imports System.Net.Sockets
Imports Cynodex
Imports Microsoft.Win32
Imports PS = Cynodex.My.PersistantSettings

''' <summary>
''' Cynodex's own code in this process, joined as the program joins it. Its HOME is the run's fresh
''' one, and its settings come from Cynodex's defaults (the runner has no Cynodex.exe.config), so
''' the hosts are set here to this machine. One class: the tests share the program's globals and
''' so run one at a time.
''' </summary>
<Collection("Cynodex")>
Public Class CynodexTests
	Private Shared ReadOnly S As Cynodex.My.MySettings = Cynodex.My.MySettings.Default
	Private Shared ReadOnly Logs As String = S.MyDataFolder & "\Logs"
	Private Shared ReadOnly UKToday As String = Date.Today.ToString("dd/MM/yyyy")

	Public Sub New()
		' As the program's start does: its folders first.
		For Each f In {S.MyDataFolder, S.MyBackUpFolder, S.MyErrorFolder}
			Directory.CreateDirectory(f)
		Next
		Screen.PointAtThisMachine()
	End Sub

	''' <summary>An empty log folder holding old logs of the given days (yyyyMMdd), each one line.</summary>
	Private Shared Sub OldLogs(ParamArray days() As String)
		If Directory.Exists(Logs) Then Directory.Delete(Logs, True)
		Directory.CreateDirectory(Logs)
		For Each d In days
			File.WriteAllText(Logs & "\" & d & ".log", "old " & d & vbLf)
		Next
	End Sub

	Private Shared Function Python(args As String) As Process
		Return Process.Start(New ProcessStartInfo(If(File.Exists("/usr/bin/python3"), "/usr/bin/python3", "python3"), "-u -W ignore " & args) With {
			.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
	End Function

	' The Logs screen lists the days oldest first, shows one, deletes an older one and
	' erases today's (still in use).
	<Fact>
	Public Sub LogsListShowDeleteAndErase()
		OldLogs("20200102", "20200101")
		PS.LogsToKeep = -1
		Globals.MyLog.Add("hello")
		Assert.Equal({"01/01/2020", "02/01/2020", UKToday}, Globals.MyLog.GetLogList(Log.ListTypes.UKDateFormat))
		Assert.Equal({"old 20200101"}, Globals.MyLog.GetLog(0))
		Assert.Matches("^\d\d:\d\d:\d\d  hello$", Globals.MyLog.GetLog(2).Last())
		Assert.True(Globals.MyLog.DeleteLog(0))
		Assert.True(Globals.MyLog.EraseLog(1))
		Assert.Equal({"02/01/2020", UKToday}, Globals.MyLog.GetLogList(Log.ListTypes.UKDateFormat))
		Assert.Empty(Globals.MyLog.GetLog(1))
		' No log at that place
		Assert.Null(Globals.MyLog.GetLog(2))
		Assert.False(Globals.MyLog.DeleteLog(2))
		Assert.False(Globals.MyLog.EraseLog(2))
	End Sub

	' The first entry of a day keeps the newest LogsToKeep logs; a negative limit keeps them all.
	<Theory>
	<InlineData(2, "03/01/2020")>
	<InlineData(-1, "01/01/2020,02/01/2020,03/01/2020")>
	Public Sub LogsToKeepLimit(keep As Integer, kept As String)
		OldLogs("20200101", "20200102", "20200103")
		PS.LogsToKeep = keep
		Globals.MyLog.Add("first of the day")
		Assert.Equal((kept & "," & UKToday).Split(","c), Globals.MyLog.GetLogList(Log.ListTypes.UKDateFormat))
	End Sub

	' A mail goes through the mail server the settings name; with none there, the
	' error is raised and SendEmail answers False.
	<Fact>
	Public Sub EmailIsSentOrItsErrorRaised()
		Dim errors As New List(Of Exception)
		Dim mail As New ThreadEmail With {.EmailTo = "dev <dev@mail.example>", .EmailFrom = "user <user@mail.example>",
			.EmailSubject = "Error Report from Tester", .EmailMessage = "Error message: none at all", .SMTPHost = S.SMTPHost,
			.SMTPTimeout = 20, .SMTPUserName = "user", .SMTPPassword = "secret"}
		AddHandler mail.ErrorOccurred, Sub(ex) errors.Add(ex)
		Assert.False(mail.SendEmail(), "something answers on 127.0.0.1:25 already")
		Assert.IsAssignableFrom(Of Net.Mail.SmtpException)(Assert.Single(errors))
		errors.Clear()
		Dim out As String
		Using server = Python("-m smtpd -n -c DebuggingServer 127.0.0.1:25")
			Try
				Dim up = False
				For i = 1 To 100
					Try
						Using c As New TcpClient("127.0.0.1", 25)
						End Using
						up = True
						Exit For
					Catch ex As SocketException
						Threading.Thread.Sleep(100)
					End Try
				Next
				Assert.True(up, "the mail stand-in did not start")
				Assert.True(mail.SendEmail())
				Threading.Thread.Sleep(500)
			Finally
				server.Kill()
			End Try
			out = server.StandardOutput.ReadToEnd()
		End Using
		Assert.Empty(errors)
		Assert.Contains("Subject: Error Report from Tester", out)
		Assert.Contains("Error message: none at all", out)
	End Sub

	' A caught exception is saved as an .err file, with the user's name, e-mail and ID.
	<Fact>
	Public Sub CaughtErrorIsSavedWithTheUserDetails()
		For Each f In Directory.GetFiles(S.MyErrorFolder, "*.err")
			File.Delete(f)
		Next
		Try
			Throw New InvalidOperationException("none at all")
		Catch ex As Exception When Globals.SendErrorMessage(ex)
		Catch ex As Exception
		End Try
		Dim report = Assert.Single(Directory.GetFiles(S.MyErrorFolder, "*.err"))
		Assert.Equal("none at all", New ErrorReporting().DeserialiseReport(report).ErrorMessage)
		Dim saved = System.Text.Encoding.UTF8.GetString(File.ReadAllBytes(report))
		For Each item In {"Cynodex Username: ", "Email address: ", "Cynodex User ID: "}
			Assert.Contains(item, saved)
		Next
	End Sub

	' Biorhythms from the date of birth as the user information screen stores it. 10000 days:
	' Male (18+1)/23, Mind (4+1)/28, Intuition (6+1)/38, in per cent.
	<Fact>
	Public Sub BiorhythmsFromTheBirthDate()
		Dim b As New BiorhythmCalculator(Date.Today.AddDays(-10000).ToString("dd/MM/yyyy"))
		Assert.True(b.GetStatus)
		Assert.Equal({83, 18, 18, 40}, {b.MaleBiorhythmPrediction, b.MindBiorhythmPrediction, b.IntuitionBiorhythmPrediction, b.AverageBiorhythmPrediction})
		Assert.Equal("Mind (18%)  Male (83%)  Intuition (18%)  Average (40%)", PS.Biorhythms)
	End Sub

	' No date, or one under 30 days ago ("-10": ten days ago), gives no biorhythms, and says why.
	<Theory>
	<InlineData("not a date", "Birth date not set")>
	<InlineData("-10", "Subject has been alive for 10 days")>
	Public Sub BiorhythmsRefuseABadBirthDate(birth As String, message As String)
		If birth = "-10" Then birth = Date.Today.AddDays(-10).ToString("dd/MM/yyyy")
		Dim b As New BiorhythmCalculator(birth)
		Assert.False(b.GetStatus)
		Assert.Equal(message, b.GetLastError)
	End Sub

	' The settings file: what Save writes, Load reads back (dates in the en-GB form they are written in).
	<Fact>
	Public Sub SettingsSaveAndLoadBack()
		PS.LastVote = #3/25/2021#
		PS.ShowCalendarBorder = True
		PS.LogsToKeep = -3
		PS.WindowsLicenceKey = "AB-12 x"
		Assert.True(PS.Save())
		PS.LastVote = Date.MinValue
		PS.ShowCalendarBorder = False
		PS.LogsToKeep = 5
		PS.WindowsLicenceKey = Nothing
		PS.Load()
		Assert.Equal(#3/25/2021#, PS.LastVote)
		Assert.True(PS.ShowCalendarBorder)
		Assert.Equal(-3, PS.LogsToKeep)
		Assert.Equal("AB-12 x", PS.WindowsLicenceKey)
	End Sub

	' A line that does not convert is reported and skipped, the others still load; a file that
	' cannot be written is reported and Save answers False.
	<Fact>
	Public Sub SettingsReportABadLineAndAFailedSave()
		Dim file = S.MyDataFolder & "\Settings.txt"
		Dim errors As New List(Of Exception)
		Dim h As PS.ExceptionOccurredEventHandler = Sub(ex) errors.Add(ex)
		AddHandler PS.ExceptionOccurred, h
		Try
			IO.File.WriteAllLines(file, {"LogsToKeep=many", "LastVote=24/12/2020 00:00:00"})
			PS.LogsToKeep = 4
			PS.Load()
			Assert.Equal(4, PS.LogsToKeep)
			Assert.Equal(#12/24/2020#, PS.LastVote)
			Assert.IsType(Of InvalidCastException)(Assert.Single(errors))
			IO.File.Delete(file)
			Directory.CreateDirectory(file)
			Try
				Assert.False(PS.Save())
				Assert.Equal(2, errors.Count)
			Finally
				Directory.Delete(file)
			End Try
		Finally
			RemoveHandler PS.ExceptionOccurred, h
		End Try
	End Sub

	''' <summary>The periods in a data file, as the next start reads them.</summary>
	Private Shared Function Saved(file As String) As String()
		Using fs = IO.File.OpenRead(file)
			Return CType(New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Deserialize(fs), Menses).GetPeriodList()
		End Using
	End Function

	' Each period record added, edited or deleted is saved to the data file, and to its backup.
	<Fact>
	Public Sub PeriodsAreSavedWithTheirBackup()
		For Each f In {S.MyDataFile, S.MyBackUpDataFile}
			If File.Exists(f) Then File.Delete(f)
		Next
		Dim jan = "5th Jan 2021 - 9th Jan 2021", feb = "3rd Feb 2021 - 7th Feb 2021", edited = "14th Feb 2021 - 18th Feb 2021"
		Globals.MyMenses = New Menses(S.MyDataFile)
		Dim m = Globals.MyMenses
		m.AddPeriod(#2/3/2021#, #2/7/2021#)
		m.AddPeriod(#1/5/2021#, #1/9/2021#)
		Assert.Equal({jan, feb}, Saved(S.MyDataFile))
		m.EditPeriod(1, #2/14/2021#, #2/18/2021#)
		Assert.Equal({jan, edited}, Saved(S.MyDataFile))
		m.DeletePeriod(0)
		' No period at that place
		m.EditPeriod(1, #3/1/2021#, #3/2/2021#)
		m.DeletePeriod(1)
		Assert.Equal(1, PS.PeriodsRecorded)
		Assert.Equal({edited}, Saved(S.MyDataFile))
		Assert.Equal({edited}, Saved(S.MyBackUpDataFile))
		' A save that fails once the data file is opened leaves the backup as it was.
		Globals.MyMenses = New Unsaveable()
		Assert.False(m.SerialiseMe())
		Assert.Equal({edited}, Saved(S.MyBackUpDataFile))
		Globals.MyMenses = m
	End Sub

	''' <summary>Not marked serializable, so writing it fails.</summary>
	Private Class Unsaveable
		Inherits Menses
		Public Sub New()
			MyBase.New(S.MyDataFile)
		End Sub
	End Class

	' The records stay in date order (the averages and predictions rest on it), an edited one too.
	<Fact>
	Public Sub EditedPeriodKeepsDateOrder()
		Globals.MyMenses = New Menses(S.MyDataFile)
		Globals.MyMenses.AddPeriod(#1/5/2021#, #1/9/2021#)
		Globals.MyMenses.AddPeriod(#2/3/2021#, #2/7/2021#)
		Globals.MyMenses.EditPeriod(1, #12/1/2020#, #12/4/2020#)
		Assert.Equal({"1st Dec 2020 - 4th Dec 2020", "5th Jan 2021 - 9th Jan 2021"}, Globals.MyMenses.GetPeriodList())
	End Sub

	' For 28-day cycles of 5 days, the next periods come a cycle after the last start (one
	' on the grid's first cell too) and the fertile days exactly a cycle apart; a prediction that
	' begins before the grid's first cell still shows its later days on it.
	<Fact>
	Public Sub PredictionsFollowTheCycle()
		Dim m As Menses = Nothing
		Dim record = Sub(first As Date, second As Date)
			m = New Menses(S.MyDataFile)
			Globals.MyMenses = m
			m.AddPeriod(first, first.AddDays(4))
			m.AddPeriod(second, second.AddDays(4))
		End Sub
		record(#11/2/2026#, #11/30/2026#)
		Dim shaded = Function(month As Date, kind As Menses.PredictionTypes) String.Join(" ",
			m.GetCalendarData(month, kind).Where(Function(c) c(11) = "Y"c).Select(Function(c) c.Substring(0, 5)))
		Assert.Equal("28/12 29/12 30/12 31/12 01/01", shaded(#12/1/2026#, Menses.PredictionTypes.Periods))
		Assert.Equal("28/12 29/12 30/12 31/12 01/01 25/01 26/01 27/01 28/01 29/01", shaded(#1/1/2027#, Menses.PredictionTypes.Periods))
		Assert.Equal("12/12 13/12 09/01 10/01", shaded(#12/1/2026#, Menses.PredictionTypes.Fertility))
		Assert.Equal("09/01 10/01 06/02 07/02", shaded(#1/1/2027#, Menses.PredictionTypes.Fertility))
		record(#11/7/2026#, #12/5/2026#)
		Assert.Equal("01/02 02/02 03/02 27/02 28/02 01/03 02/03 03/03", shaded(#2/1/2027#, Menses.PredictionTypes.Periods))
		Assert.Equal("01/03 02/03 03/03 27/03 28/03 29/03 30/03 31/03", shaded(#3/1/2027#, Menses.PredictionTypes.Periods))
		record(#10/27/2026#, #11/24/2026#)
		Assert.Equal("01/02 28/02 01/03", shaded(#2/1/2027#, Menses.PredictionTypes.Fertility))
		Assert.Equal("01/03 28/03 29/03", shaded(#3/1/2027#, Menses.PredictionTypes.Fertility))
	End Sub

	' The daily check reads the version page into the registry and the settings.
	<Fact>
	Public Sub UpdateCheckStoresTheVersionPage()
		Dim bin = Path.Combine(UpdaterRun.Root(), "bin")
		Using server = Python("""" & Path.Combine(UpdaterRun.Root(), "stubs", "update_server.py") & """ 0 """ & bin & """ 1.2.3.4 1.0.0.9")
			Try
				Dim port = server.StandardOutput.ReadLine().Split(":"c)(2).TrimEnd("/"c)
				S("UpdatePage") = "http://127.0.0.1:" & port & "/bin/versional.php?atom="
				S.WAN = True
				Globals.MyStatus = Globals.ApplicationStatus.AllOK
				PS.LastUpdate = Date.Today.AddDays(-1)
				Dim updates As New CynodexUpdates
				updates.CheckForUpdates()
				Dim key = "HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\Version"
				Assert.Equal({"1.2.3.4", "www.localhost:" & port & "/bin/Cynodex.exe", New FileInfo(Path.Combine(bin, "Cynodex.exe")).Length.ToString,
					"1.0.0.9", "www.localhost:" & port & "/bin/SoftwareUpdater.exe", New FileInfo(Path.Combine(bin, "SoftwareUpdater.exe")).Length.ToString},
					{"Latest", "LatestLocation", "LatestFileSize", "LatestUpdater", "LatestUpdaterLocation", "LatestUpdaterFileSize"}.
					Select(Function(v) Registry.GetValue(key, v, Nothing)))
				Assert.Equal("1", PS.UserCount)
				Assert.Equal("127.0.0.1", PS.DynamicFTP)
				Assert.Equal(Date.Today, PS.LastUpdate)
				Assert.Contains("LastUpdate=" & Date.Today.ToString(), File.ReadAllLines(S.MyDataFolder & "\Settings.txt"))
				' No path has a drive letter here, so the update files' check ends at the name.
				Assert.Equal("File name format incorrect", updates.CheckUpdateFile(CynodexUpdates.UpdateFiles.Cynodex_Update, True))
			Finally
				server.Kill()
			End Try
		End Using
	End Sub

	' The check runs only when all is well, online, and not yet today; without the page it must
	' not count as done.
	<Theory>
	<InlineData(-2, True, -1, "Updates check skipped as my status is incorrect")>
	<InlineData(0, False, -1, "Updates check skipped as no Internet connection available")>
	<InlineData(0, True, 0, "Daily updates check skipped as we have already checked today")>
	<InlineData(0, True, -1, "  Insufficient data retrieved from web")>
	Public Sub UpdateCheckSkippedOrFailed(status As Integer, wan As Boolean, last As Integer, entry As String)
		Globals.MyStatus = CType(status, Globals.ApplicationStatus)
		S.WAN = wan
		PS.LastUpdate = Date.Today.AddDays(last)
		Dim entries As New List(Of String)
		Dim updates As New CynodexUpdates
		AddHandler updates.AddLogEntry, Sub(e) entries.Add(e)
		updates.CheckForUpdates()
		Globals.MyStatus = Globals.ApplicationStatus.AllOK
		Assert.Contains(entry, entries)
		Assert.Equal(Date.Today.AddDays(last), PS.LastUpdate)
	End Sub
End Class
