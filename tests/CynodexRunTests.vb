Imports System.Text.RegularExpressions
Imports System.Xml.Linq

''' <summary>
''' Runs the built bin/Cynodex.exe as its users do: a separate mono process in a copy of bin/
''' (dir/app, its settings pointed at this machine), HOME an empty dir/home, on the run's Xvfb
''' display; what it shows is found by window name with xdotool.
''' </summary>
Friend Module CynodexRun
	Friend Function Install() As String
		Dim dir = Path.Combine(Path.GetTempPath(), "cyntest-" & Guid.NewGuid().ToString("N"))
		Dim app = Path.Combine(dir, "app")
		Directory.CreateDirectory(app)
		Directory.CreateDirectory(Path.Combine(dir, "home"))
		For Each f In Directory.GetFiles(Path.Combine(UpdaterRun.Root(), "bin"))
			File.Copy(f, Path.Combine(app, Path.GetFileName(f)))
		Next
		' As stubs/start.sh does; nothing listens on port 1, so the update page is not there.
		Dim config = Path.Combine(app, "Cynodex.exe.config")
		File.WriteAllText(config, Regex.Replace(File.ReadAllText(config),
			"(<setting name=""(PingHost|SMTPHost|UpdatePage)""[^>]*>\s*<value>)[^<]*",
			Function(m) m.Groups(1).Value & If(m.Groups(2).Value = "UpdatePage", "http://127.0.0.1:1/bin/versional.php?atom=", "127.0.0.1")))
		Return dir
	End Function

	Friend Function Start(dir As String) As Process
		Dim psi = UpdaterRun.MonoRun(Path.Combine(dir, "app", "Cynodex.exe"), dir)
		For Each v In {"http_proxy", "https_proxy", "HTTP_PROXY", "HTTPS_PROXY"}
			psi.EnvironmentVariables.Remove(v)
		Next
		Return Process.Start(psi)
	End Function

	''' <summary>The id of the first X window named exactly <paramref name="name"/>, waited for up to 60 s.</summary>
	Friend Function Window(name As String, Optional visible As Boolean = False) As String
		Dim watch = Stopwatch.StartNew()
		' Searched again and again: a search ends with an X error when a window goes while it looks.
		Do
			Using p = Process.Start(New ProcessStartInfo("xdotool", "search " & If(visible, "--onlyvisible ", "") & "--name ""^" & name & "$""") With {
				.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
				Dim id = p.StandardOutput.ReadLine()
				p.WaitForExit()
				If id IsNot Nothing Then Return id
			End Using
			Threading.Thread.Sleep(200)
		Loop While watch.Elapsed.TotalSeconds < 60
		Assert.Fail("no window """ & name & """ within 60 s")
		Return Nothing
	End Function

	Private Declare Function XOpenDisplay Lib "libX11" (name As IntPtr) As IntPtr
	Private Declare Function XInternAtom Lib "libX11" (display As IntPtr, name As String, onlyIfExists As Boolean) As Long
	Private Declare Function XSendEvent Lib "libX11" (display As IntPtr, window As Long, propagate As Boolean, mask As Long, ev As Long()) As Integer
	Private Declare Function XCloseDisplay Lib "libX11" (display As IntPtr) As Integer
	Private Delegate Function XErrorHandler(display As IntPtr, ev As IntPtr) As Integer
	Private Declare Function XSetErrorHandler Lib "libX11" (handler As XErrorHandler) As IntPtr
	' Xlib's own handler ends the process on an error, e.g. a window gone before the event reached it.
	Private ReadOnly IgnoreXErrors As XErrorHandler = Function(d, e) 0

	''' <summary>
	''' What a window manager sends when the user clicks a window's close box (WM_DELETE_WINDOW);
	''' none runs under Xvfb.
	''' </summary>
	Friend Sub CloseWindow(id As String)
		XSetErrorHandler(IgnoreXErrors)
		Dim d = XOpenDisplay(IntPtr.Zero)
		' An XClientMessageEvent in 64-bit longs: type, serial, send_event, display, window,
		' message_type, format, data.
		Dim ev(23) As Long
		ev(0) = 33
		ev(4) = CLng(id)
		ev(5) = XInternAtom(d, "WM_PROTOCOLS", False)
		ev(6) = 32
		ev(7) = XInternAtom(d, "WM_DELETE_WINDOW", False)
		XSendEvent(d, ev(4), False, 0, ev)
		XCloseDisplay(d)
	End Sub

	''' <summary>Starts Cynodex, waits for its first screen, the Disclaimer, then closes it as its user does.</summary>
	Friend Sub RunToDisclaimer(dir As String)
		Using p = Start(dir)
			Try
				Window("Disclaimer")
				CloseWindow(Window("Cynodex", visible:=True))
				Assert.True(p.WaitForExit(30000), "Cynodex did not end within 30 s of its window closing")
			Finally
				If Not p.HasExited Then p.Kill()
			End Try
		End Using
	End Sub

	''' <summary>A value from Mono's registry (its key folders in lower case) under HOME.</summary>
	Friend Function RegValue(dir As String, key As String, name As String) As String
		Return XElement.Load(Path.Combine(dir, "home", ".mono", "registry", "CurrentUser", "software", key, "values.xml")).
			<value>.Single(Function(v) v.@name = name).Value
	End Function
End Module

' Each run starts a program with windows: one at a time, so each finds its own.
<Collection("Cynodex")>
Public Class CynodexRunTests
	' From an empty HOME the first screen is the Disclaimer; the data folders, settings file,
	' log and the ID's four registry copies are written, and the next start keeps the ID.
	<Fact>
	Public Sub StartsOnTheDisclaimerAndKeepsItsID()
		Dim dir = CynodexRun.Install()
		Dim data = Path.Combine(dir, "home", "Cynodex")
		CynodexRun.RunToDisclaimer(dir)
		Assert.True(Directory.Exists(Path.Combine(data, "Backup")) AndAlso Directory.Exists(Path.Combine(data, "Errors")))
		Assert.Contains("DisclaimerRead=False", File.ReadAllLines(Path.Combine(data, "Settings.txt")))
		Dim log = File.ReadAllText(Path.Combine(data, "Logs", Date.Today.ToString("yyyyMMdd") & ".log"))
		Assert.Matches("Starting Cynodex version [\d.]+\n(.*\n)*.*My status = Starting\n(.*\n)*.*Ending Cynodex\n$", log)
		Dim id = CynodexRun.RegValue(dir, "contact consultants/cynodex/licence", "ID")
		Assert.Matches("^[1-9][0-9]{15}$", id)
		Assert.Equal(StrReverse(id), CynodexRun.RegValue(dir, "microsoft/backup/licence", "ID"))
		Assert.Equal(StrReverse(id), CynodexRun.RegValue(dir, "classes/.cynodex", "OpenHTMLDocument"))
		Assert.Equal(id, Convert.ToInt64(CynodexRun.RegValue(dir, "microsoft/atomic/statistics", "DeltaX"), 16).ToString())
		CynodexRun.RunToDisclaimer(dir)
		Assert.Equal(id, CynodexRun.RegValue(dir, "contact consultants/cynodex/licence", "ID"))
		Directory.Delete(dir, True)
	End Sub

	' Period data in the old format (yyyyMMddyyyyMMdd a line) is imported at start into the
	' data file and its backup, and the old file moved to Backup.
	<Fact>
	Public Sub ImportsOldFormatPeriodData()
		Dim dir = CynodexRun.Install()
		Dim data = Path.Combine(dir, "home", "Cynodex")
		Dim old = {"2021010520210109", "2021020320210207"}
		Directory.CreateDirectory(data)
		File.WriteAllLines(Path.Combine(data, "MyMenses.dat"), old)
		CynodexRun.RunToDisclaimer(dir)
		Assert.False(File.Exists(Path.Combine(data, "MyMenses.dat")))
		Assert.Equal(old, File.ReadAllLines(Path.Combine(data, "Backup", "MyMenses.dat")))
		Assert.Contains("PeriodsRecorded=2", File.ReadAllLines(Path.Combine(data, "Settings.txt")))
		Assert.Equal(File.ReadAllBytes(Path.Combine(data, "MyPeriods.dat")), File.ReadAllBytes(Path.Combine(data, "Backup", "MyPeriods.bak")))
		Directory.Delete(dir, True)
	End Sub

	' An update waiting in upd\ is offered at start; accepted, Cynodex closes and starts
	' SoftwareUpdater.exe from its folder, which puts the new Cynodex.exe in place and starts it.
	<Fact>
	Public Sub AcceptedUpdateStartsTheUpdaterOnClose()
		Dim dir = CynodexRun.Install()
		Dim app = Path.Combine(dir, "app"), marker = Path.Combine(dir, "started.txt")
		Directory.CreateDirectory(Path.Combine(app, "upd"))
		UpdaterRun.MakeCynodex(Path.Combine(app, "upd"), "CynodexNew", marker)
		Using p = CynodexRun.Start(dir)
			Try
				Dim box = CynodexRun.Window("Cynodex Upgrade", visible:=True)
				' OK, the default button (again, should a key come before the box takes keys)
				For i = 1 To 30
					Process.Start(New ProcessStartInfo("xdotool", "key --window " & box & " Return") With {
						.UseShellExecute = False, .RedirectStandardError = True}).WaitForExit()
					If p.WaitForExit(1000) Then Exit For
				Next
				Assert.True(p.HasExited, "Cynodex did not close for the update within 30 s")
			Finally
				If Not p.HasExited Then p.Kill()
			End Try
		End Using
		Dim log = File.ReadAllText(Path.Combine(dir, "home", "Cynodex", "Logs", Date.Today.ToString("yyyyMMdd") & ".log"))
		Assert.Matches("Beginning Cynodex update, closing down Cynodex \.\.\n.*Starting the software updater\n", log)
		' The updater waits 12 s before it swaps.
		For i = 1 To 120
			If File.Exists(marker) Then Exit For
			Threading.Thread.Sleep(250)
		Next
		Assert.True(File.Exists(marker), "the updater did not start the new Cynodex.exe within 30 s")
		Assert.Equal("CynodexNew in " & app & "/", File.ReadAllText(marker))
		Directory.Delete(dir, True)
	End Sub
End Class
