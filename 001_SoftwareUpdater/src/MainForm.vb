Imports Microsoft.VisualBasic
Imports System.IO

Public Class MainForm
	Private m_LogFile As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\Cynodex\MyUpdateLog.txt"
	Private m_NewExeFile As String = My.Application.Info.DirectoryPath & "\upd\Cynodex.exe"
	Private m_OldExeFile As String = My.Application.Info.DirectoryPath & "\Cynodex.exe"
	Private m_PreviousExeFile As String = My.Application.Info.DirectoryPath & "\upd\Cynodex.old"
	Private m_KeepAlive As Boolean = True

	Public Sub New()
		MyBase.New()
		InitializeComponent()
		'	Report the reason when the session ends
		AddHandler Microsoft.Win32.SystemEvents.SessionEnding, AddressOf Shutdown.OnShuttingdown
		AddHandler Microsoft.Win32.SystemEvents.SessionEnded, AddressOf Shutdown.OnShutdown
		'	Enable timed proccess
		timerGo.Enabled = True
	End Sub
	''' <summary>
	''' First tick comes 12 s after construction; disabling the timer at once keeps the swap to one
	''' run.
	''' </summary>
	Private Sub AndAction(ByVal sender As Object, ByVal e As EventArgs) Handles timerGo.Tick
		'	This deals with the UPD folder
		timerGo.Enabled = False
		'	Delete the previous log file
		Try
			' Clearing the log first keeps only this run's entries.
			If File.Exists(m_LogFile) = True Then
				Kill(m_LogFile)
				Threading.Thread.Sleep(1000)
			End If
		Catch ex As Exception
			LogThis("* Error in 'Cycle' routine while deleting the previous log file")
			LogThis("* File: " & m_LogFile)
		End Try
		If Cycle() = False Then
			LogThis("* Software update could not install new exe file (Cynodex.exe)")
			LogThis("* Software update has failed, call 01632 960123 immediately")
		Else
			LogThis("Software update has updated this installation successfully")
		End If
		'	Self-destruct
		m_KeepAlive = False
		Me.Close()
	End Sub
	Private Function Cycle() As Boolean
		'	Carry out the swap if possible
		LogThis("Starting Cynodex update process ...")
		'	Delete the previous exe file
		Try
			If File.Exists(m_PreviousExeFile) = True Then
				Kill(m_PreviousExeFile)
				Threading.Thread.Sleep(1000)
			End If
		Catch ex As Exception
			LogThis("* Error in 'Cycle' routine while deleting the previous exe file")
			LogThis("* File: " & m_PreviousExeFile)
		End Try
		If File.Exists(m_NewExeFile) = True Then
			LogThis("New exe file (Cynodex.exe) prepared for exchange")
		Else
			LogThis("* Update file is missing")
			LogThis("* File: " & m_NewExeFile)
			LogThis("* Update process aborted")
			Return False
		End If
		' Both checks abort before the installed file is touched, leaving it in place.
		If File.Exists(m_PreviousExeFile) = False Then
			LogThis("Previous exe file (Cynodex.old) deleted")
		Else
			LogThis("* Previous exe file not deleted")
			LogThis("* File: " & m_PreviousExeFile)
			LogThis("* Update process aborted")
			Return False
		End If
		'	Move the existing exe file to .old
		Try
			Dim ExeFileInfo As System.IO.FileInfo = New System.IO.FileInfo(m_OldExeFile)
			' MoveTo fails when the destination exists, which is why the .old file must be gone
			' before this step.
			ExeFileInfo.MoveTo(m_PreviousExeFile)
			Threading.Thread.Sleep(1000)
		Catch ex As Exception
			LogThis("* Error in 'Cycle' routine while moving the existing exe file")
			LogThis("* File: " & m_OldExeFile)
		End Try
		' Success is judged by the file system; the Catch above only logs.
		If File.Exists(m_OldExeFile) = False Then
			LogThis("Existing exe file (Cynodex.exe) moved successfully")
		Else
			LogThis("* Existing exe file could not be moved")
			LogThis("* File: " & m_OldExeFile)
			LogThis("* Update process aborted")
			Return False
		End If
		'	Move the new exe file into place
		Try
			Dim ExeFileInfo As System.IO.FileInfo = New System.IO.FileInfo(m_NewExeFile)
			ExeFileInfo.MoveTo(m_OldExeFile)
		Catch ex As Exception
			LogThis("* Error in 'Cycle' routine while moving the new exe file")
			LogThis("* File: " & m_NewExeFile)
		End Try
		' On failure here the previous file is moved back, so that it is started on close.
		If File.Exists(m_OldExeFile) = True Then
			LogThis("New exe file successfully installed")
		Else
			LogThis("* New exe file could not be installed")
			LogThis("* File: " & m_OldExeFile)
			Try
				File.Move(m_PreviousExeFile, m_OldExeFile)
			Catch ex As Exception
				LogThis("* Error in 'Cycle' routine while moving the previous exe file back")
				LogThis("* File: " & m_PreviousExeFile)
			End Try
			LogThis("* Update process aborted")
			Return False
		End If
		Return True
	End Function
	''' <summary>
	''' Never throws; an entry is lost when the log file cannot be opened.
	''' </summary>
	Private Sub LogThis(ByVal LogWhat As String)
		Try
			Using writer As StreamWriter = File.AppendText(m_LogFile)
				writer.WriteLine(Now.ToString("dd/MM/yy HH:mm:ss  ") & LogWhat)
				writer.Close()
			End Using
		Catch ex As Exception
			'	Ignore fail silently if we are being used by another process
			'	This can happen well occasionally ...
		End Try
	End Sub

	Private Sub AndFinally(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Closing is refused until AndAction clears m_KeepAlive, so the restart below runs only
		' after the swap has been attempted.
		e.Cancel = m_KeepAlive
		If e.Cancel = False Then
			Try
				If File.Exists(m_OldExeFile) = True Then
					' Started by a path with the system's own separator: under Mono the backslash one
					' would give the program the parent folder as its base, where its libraries are not.
					Process.Start(Path.Combine(My.Application.Info.DirectoryPath, "Cynodex.exe"))
				End If
			Catch ex As Exception
				MsgBox("Unable to auto-start Cynodex, please restart manually." & vbCr & vbCr & "Thank you.", MsgBoxStyle.Information, "Unknown Problem")
			End Try
		End If
	End Sub
End Class
