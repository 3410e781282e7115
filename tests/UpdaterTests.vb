Imports System.Reflection.Emit
Imports System.Text.RegularExpressions
Imports Microsoft.Win32

''' <summary>
''' Runs the built bin/SoftwareUpdater.exe as its users do: a separate mono process in a folder
''' holding Cynodex.exe (and upd\Cynodex.exe), with HOME as the Personal folder.
''' </summary>
Friend Module UpdaterRun
	''' <summary>The checkout's top folder (the one holding build.sh).</summary>
	Friend Function Root() As String
		Dim d = Path.GetDirectoryName(GetType(UpdaterRun).Assembly.Location)
		Do Until File.Exists(Path.Combine(d, "build.sh"))
			d = Path.GetDirectoryName(d)
		Loop
		Return d
	End Function

	''' <summary>
	''' Writes a managed Cynodex.exe whose assembly name is <paramref name="name"/>; when run it
	''' writes that name and its base folder into <paramref name="marker"/>: which one the updater
	''' started, and whether from its own folder (where its libraries are found).
	''' </summary>
	Friend Sub MakeCynodex(folder As String, name As String, marker As String)
		Dim ab = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName(name), AssemblyBuilderAccess.Save, folder)
		Dim tb = ab.DefineDynamicModule(name, "Cynodex.exe").DefineType("P", TypeAttributes.Public)
		Dim main = tb.DefineMethod("Main", MethodAttributes.Public Or MethodAttributes.Static, Nothing, Type.EmptyTypes)
		Dim il = main.GetILGenerator()
		il.Emit(OpCodes.Ldstr, marker)
		il.Emit(OpCodes.Ldstr, name & " in ")
		il.Emit(OpCodes.Call, GetType(AppDomain).GetProperty("CurrentDomain").GetGetMethod())
		il.Emit(OpCodes.Callvirt, GetType(AppDomain).GetProperty("BaseDirectory").GetGetMethod())
		il.Emit(OpCodes.Call, GetType(String).GetMethod("Concat", {GetType(String), GetType(String)}))
		il.Emit(OpCodes.Call, GetType(File).GetMethod("WriteAllText", {GetType(String), GetType(String)}))
		il.Emit(OpCodes.Ret)
		tb.CreateType()
		ab.SetEntryPoint(main, PEFileKinds.ConsoleApplication)
		ab.Save("Cynodex.exe")
	End Sub

	''' <summary>
	''' Runs the updater in a fresh folder and returns that folder once the updater has ended and
	''' the Cynodex.exe it restarted has written its marker (dir/started.txt). onceMoved, given,
	''' runs on dir as soon as the updater has moved the installed Cynodex.exe aside.
	''' </summary>
	Friend Function Run(withUpdate As Boolean, Optional onceMoved As Action(Of String) = Nothing) As String
		Dim dir = Path.Combine(Path.GetTempPath(), "updtest-" & Guid.NewGuid().ToString("N"))
		Directory.CreateDirectory(Path.Combine(dir, "home", "Cynodex"))
		Directory.CreateDirectory(Path.Combine(dir, "upd"))
		' The program's folder: the updater with the libraries it loads, and stand-ins for Cynodex.exe.
		For Each f In Directory.GetFiles(Path.Combine(Root(), "bin"))
			If Path.GetFileName(f) <> "Cynodex.exe" Then File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
		Next
		Dim marker = Path.Combine(dir, "started.txt")
		MakeCynodex(dir, "CynodexOld", marker)
		If withUpdate Then
			MakeCynodex(Path.Combine(dir, "upd"), "CynodexNew", marker)
			' Left by an earlier update; the updater must clear it, and the old log, first.
			File.WriteAllText(Path.Combine(dir, "upd", "Cynodex.old"), "stale")
			File.WriteAllText(Path.Combine(dir, "home", "Cynodex", "MyUpdateLog.txt"), "stale" & vbLf)
		End If
		' The temp folder of its own keeps the two cases, run side by side, from handing over to each other.
		Using p = Process.Start(MonoRun(Path.Combine(dir, "SoftwareUpdater.exe"), dir))
			If onceMoved IsNot Nothing Then
				Do While File.Exists(Path.Combine(dir, "Cynodex.exe")) AndAlso Not p.HasExited
					Threading.Thread.Sleep(10)
				Loop
				onceMoved(dir)
			End If
			If Not p.WaitForExit(60000) Then
				p.Kill()
				Assert.Fail("the updater did not end within 60 s")
			End If
		End Using
		Dim waited = 0
		Do Until File.Exists(marker) OrElse waited >= 20000
			Threading.Thread.Sleep(250)
			waited += 250
		Loop
		Return dir
	End Function

	''' <summary>
	''' A mono run of exe from its own folder as its users run it (en-GB, backslash paths mapped),
	''' with HOME dir/home and dir as its temp folder: both programs are single-instance through a
	''' pipe there, so a run of its own finds no other.
	''' </summary>
	Friend Function MonoRun(exe As String, dir As String) As ProcessStartInfo
		Dim psi As New ProcessStartInfo("mono", """" & exe & """") With {
			.UseShellExecute = False, .WorkingDirectory = Path.GetDirectoryName(exe)}
		psi.EnvironmentVariables("HOME") = Path.Combine(dir, "home")
		psi.EnvironmentVariables("LANG") = "en_GB.UTF-8"
		psi.EnvironmentVariables("MONO_IOMAP") = "all"
		psi.EnvironmentVariables("TMPDIR") = dir
		Return psi
	End Function

	''' <summary>The log's entries without their "dd/MM/yy HH:mm:ss  " stamps.</summary>
	Friend Function LogEntries(dir As String) As String()
		Return File.ReadAllLines(Path.Combine(dir, "home", "Cynodex", "MyUpdateLog.txt")).
			Select(Function(l) Regex.Match(l, "^\d\d/\d\d/\d\d \d\d:\d\d:\d\d  (.*)$").Groups(1).Value).ToArray()
	End Function

	Friend Function AsmName(file As String) As String
		Return AssemblyName.GetAssemblyName(file).Name
	End Function

	''' <summary>
	''' An aborted update: the old Cynodex.exe in place and restarted from its own folder, no .old
	''' left, and the log holding <paramref name="steps"/> and then the abort.
	''' </summary>
	Friend Sub AssertOldRestarted(dir As String, ParamArray steps() As String)
		Assert.Equal("CynodexOld", AsmName(Path.Combine(dir, "Cynodex.exe")))
		Assert.False(File.Exists(Path.Combine(dir, "upd", "Cynodex.old")))
		Assert.Equal(steps.Concat({"* Update process aborted",
			"* Software update could not install new exe file (Cynodex.exe)",
			"* Software update has failed, call 01632 960123 immediately"}).ToArray(), LogEntries(dir))
		Assert.Equal("CynodexOld in " & dir & "/", File.ReadAllText(Path.Combine(dir, "started.txt")))
		Directory.Delete(dir, True)
	End Sub
End Module

' The two runs sit in separate classes so that xunit runs them side by side.
Public Class UpdaterSwapTest
	<Fact>
	Public Sub SwapsLogsAndStartsTheNewExe()
		Dim dir = UpdaterRun.Run(True)
		Assert.Equal("CynodexNew", UpdaterRun.AsmName(Path.Combine(dir, "Cynodex.exe")))
		Assert.Equal("CynodexOld", UpdaterRun.AsmName(Path.Combine(dir, "upd", "Cynodex.old")))
		Assert.False(File.Exists(Path.Combine(dir, "upd", "Cynodex.exe")))
		Assert.Equal({"Starting Cynodex update process ...",
			"New exe file (Cynodex.exe) prepared for exchange",
			"Previous exe file (Cynodex.old) deleted",
			"Existing exe file (Cynodex.exe) moved successfully",
			"New exe file successfully installed",
			"Software update has updated this installation successfully"}, UpdaterRun.LogEntries(dir))
		Assert.Equal("CynodexNew in " & dir & "/", File.ReadAllText(Path.Combine(dir, "started.txt")))
		Directory.Delete(dir, True)
	End Sub
End Class

Public Class UpdaterMissingFileTest
	<Fact>
	Public Sub AbortsAndRestartsTheOldExe()
		Dim dir = UpdaterRun.Run(False)
		UpdaterRun.AssertOldRestarted(dir, "Starting Cynodex update process ...",
			"* Update file is missing",
			"* File: " & dir & "\upd\Cynodex.exe")
	End Sub
End Class

' The update file cannot be moved into place (here it is gone by then): the installed one goes
' back and is restarted.
Public Class UpdaterMoveFailsTest
	<Fact>
	Public Sub MovesTheOldExeBackAndRestartsIt()
		Dim dir = UpdaterRun.Run(True, Sub(d) File.Delete(Path.Combine(d, "upd", "Cynodex.exe")))
		UpdaterRun.AssertOldRestarted(dir, "Starting Cynodex update process ...",
			"New exe file (Cynodex.exe) prepared for exchange",
			"Previous exe file (Cynodex.old) deleted",
			"Existing exe file (Cynodex.exe) moved successfully",
			"* Error in 'Cycle' routine while moving the new exe file",
			"* File: " & dir & "\upd\Cynodex.exe",
			"* New exe file could not be installed",
			"* File: " & dir & "\Cynodex.exe")
	End Sub
End Class

' Mono never raises SystemEvents.SessionEnding/SessionEnded, so the handlers are called directly.
Public Class UpdaterSessionEndTest
	<Fact>
	Public Sub HandlersWriteTheReason()
		Dim t = Assembly.LoadFrom(Path.Combine(UpdaterRun.Root(), "bin", "SoftwareUpdater.exe")).GetType("SoftwareUpdater.Shutdown")
		Dim out As New StringWriter(), old = Console.Out
		Console.SetOut(out)
		Try
			t.GetMethod("OnShuttingdown").Invoke(Nothing, {Nothing, New SessionEndingEventArgs(SessionEndReasons.Logoff)})
			t.GetMethod("OnShutdown").Invoke(Nothing, {Nothing, New SessionEndedEventArgs(SessionEndReasons.SystemShutdown)})
		Finally
			Console.SetOut(old)
		End Try
		Assert.Equal("Shutting down - Reason is 1" & vbLf & "Shutdown - Reason is 2" & vbLf, out.ToString())
	End Sub
End Class
