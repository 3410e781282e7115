' Runs MainForm actions behind menu, timer and button events: downloading an update, sending
' registration details, animating a label's width, showing and pruning log files, quitting, and
' emailing saved error reports. Most actions show a question through MyDialog or MsgBox and go on
' only on Yes; the MyDialog routines read the form's own DialogResult afterwards. Inside Try
' blocks, SendErrorMessage runs first as an exception filter. When it returns True the empty
' handler swallows the error and execution continues after End Try; otherwise the generic handler
' shows a message. MainFormStyles names the layouts given to SetForm and compared with
' m_CurrentFormStyle.
Option Explicit On 


Imports System.IO
Imports System.Net.Mail
Imports Cynodex.My.Resources

Partial Public Class MainForm

    Inherits System.Windows.Forms.Form

#Region "HANDLE BLOCK EVENT METHODS"

    Private Sub DownloadUpgrade(ByVal sender As Object, ByVal e As System.EventArgs)

        'Declarations
        Dim CynodexPath As String
        Dim MyCynodexDownload As CynodexDownloads

        ' Any answer other than Yes ends the routine before the form is hidden, so nothing is
        ' deleted or downloaded.
        MyDialog.ShowQuestionMessage("Downloading the Cynodex update file could take up to a minute are you sure you want to continue?")
        If DialogResult <> System.Windows.Forms.DialogResult.Yes Then Exit Sub

        'Initialisations
        Me.Visible = False
        ' The update is always fetched into the "upd" subfolder of the startup folder, and the
        ' same path is rebuilt for the cleanup in step 3.
        CynodexPath = System.Windows.Forms.Application.StartupPath & "\upd\Cynodex.exe"

        '1. If the Cynodex update file already exists then delete it
        Try
            If File.Exists(CynodexPath) Then
                Kill(CynodexPath)
                ' The half-second pause gives the delete time to take effect before the re-check.
                ' A file that is still present stops the routine rather than downloading over it.
                System.Threading.Thread.Sleep(500)
                If File.Exists(CynodexPath) Then
                    MyDialog.ShowCriticalMessage("An existing Cynodex update file could not be deleted!")
                    Me.Visible = True
                    Exit Sub
                End If
            End If
        Catch ex As Exception When SendErrorMessage(ex)
        Catch ex As Exception
            ' This handler is reached only when SendErrorMessage returns False. When it returns
            ' True, the routine carries on to the download step with the form still hidden.
            MyDialog.ShowCriticalMessage("An unexpected error occurred!")
            Me.Visible = True
            Exit Sub
        End Try

        '2. Download the Cynodex update file
        Try
            MyCynodexDownload = New CynodexDownloads
            ' A False result means no usable update. The form is shown again, since it was hidden
            ' at the start.
            If MyCynodexDownload.ForceDownloadOfUpdateFile = False Then
                MyDialog.ShowInformationMessage("Unable to download Cynodex update." & ControlChars.CrLf & "Update request cancelled")
                Me.Visible = True
                Exit Sub
            End If
        Catch ex As Exception When SendErrorMessage(ex)
        Catch ex As Exception
            MyDialog.ShowCriticalMessage("An unexpected error occurred!")
            Me.Visible = True
            Exit Sub
        End Try

        '3. Ask user if they want to close
        MyDialog.ShowQuestionMessage("Click 'Yes' to close Cynodex and re-open with the downloaded Cynodex update.")
        ' The form reappears before the answer is acted on, so it is visible whether it closes or
        ' stays open.
        Me.Visible = True
        If DialogResult = System.Windows.Forms.DialogResult.Yes Then
            ' The status is set before Close, so it is already in place while the form closes.
            MyStatus = ApplicationStatus.DownloadUpdate
            Me.Close()
        Else
            Try
                ' Declining removes the downloaded file so it is not left in "upd"; a failed
                ' delete is only reported.
                Kill(System.Windows.Forms.Application.StartupPath & "\upd\Cynodex.exe")
            Catch ex As Exception When SendErrorMessage(ex)
            Catch ex As Exception
                MyDialog.ShowInformationMessage("I was unable to delete the downloaded Cynodex update.")
            End Try
        End If

    End Sub

    Private Sub RegisterMe()

        MyDialog.ShowQuestionMessage("Do you want to send your registration Information to Cynodex?")
        If DialogResult = Windows.Forms.DialogResult.Yes Then
            ' The date is saved only when SendMessage returns True, so a failed send leaves the
            ' previous registration date unchanged.
            If SendMessage("registration") Then
                My.PersistantSettings.LastRegistration = Today
                My.PersistantSettings.Save()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Widens the label in 100 steps from near zero to a width set by GrowBy, then shows FinalText.
    ''' The text changes only after the growth ends.
    ''' </summary>
    Private Sub GrowButton(ByVal MyLabel As Label, ByVal GrowBy As Integer, ByVal FinalText As String)

        'Declarations
        Dim FinalWidth As Integer
        Dim GrowthValue As Decimal
        Dim i As Integer

        'Initialisation
        FinalWidth = 120 + CInt(GrowBy / 100 * 275)
        ' Example: GrowBy 50 gives 120 + CInt(137.5) = 258, because CInt rounds half to even, so
        ' each step adds 2.58. GrowBy 0 ends at 120 and GrowBy 100 at 395.
        GrowthValue = FinalWidth / 100


        For i = 1 To 100
            ' The Decimal product is rounded to an Integer width. Step 1 is about 1% of the final
            ' width whatever the label's width was before, and step 100 lands exactly on
            ' FinalWidth.
            MyLabel.Width = GrowthValue * i
            ' DoEvents lets the label repaint between steps; without it only the final width would
            ' be seen.
            System.Windows.Forms.Application.DoEvents()
        Next i

        MyLabel.Text = FinalText
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub ShowDisclaimerNow(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuShowDisclaimerNow.Click

        SetForm(MainFormStyles.Disclaimer)

    End Sub

    Private Sub RefreshLog(ByVal sender As Object, ByVal e As System.EventArgs)

        'Declarations
        Dim LogCollection() As String

        ' The list is cleared first, so no selection (index -1) or a Nothing result leaves it
        ' empty.
        lstMain1.Items.Clear()

        If cmbMain1.SelectedIndex > -1 Then
            'Gets and then populates the chosen logfile into the logfile box
            LogCollection = MyLog.GetLog(cmbMain1.SelectedIndex)
            If Not LogCollection Is Nothing Then
                lstMain1.Items.AddRange(LogCollection)
            End If
            picLogo.Focus()
        End If

    End Sub
    Private Sub KillMe(ByVal sender As Object, ByVal e As System.EventArgs) Handles timerKillMe.Tick

        ' Disabling the timer first makes the tick run only once, before CynodexQuit.
        timerKillMe.Enabled = False
        CynodexQuit()

    End Sub
    Private Sub PopMenuClose(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PopMenu.Opening

        ' The popup menu opens only in the Options layout; in any other layout the Opening event
        ' is cancelled.
        e.Cancel = m_CurrentFormStyle <> MainFormStyles.Options

    End Sub

    Private Sub DeleteLog(ByVal sender As Object, ByVal e As System.EventArgs)

        'Declarations
        Dim ExtraMessage As String
        Dim MyResult As Boolean

        ' The last combo entry is erased and any other entry is deleted. With 3 entries, index 2
        ' gives "erase" and index 0 gives "delete". The verb also builds the result text:
        ' "erase"+"d" and "delete"+"d".
        ExtraMessage = IIf(cmbMain1.SelectedIndex = cmbMain1.Items.Count - 1, "erase", "delete").ToString
        MyResult = False

        MyDialog.ShowQuestionMessage("Are you sure you want to " & ExtraMessage & " the selected log file?")
        If DialogResult <> System.Windows.Forms.DialogResult.Yes Then Exit Sub

        If cmbMain1.SelectedIndex = cmbMain1.Items.Count - 1 Then
            MyResult = MyLog.EraseLog(cmbMain1.SelectedIndex)
        Else
            MyResult = MyLog.DeleteLog(cmbMain1.SelectedIndex)
        End If
        MyDialog.ShowInformationMessage("The log file has " & IIf(MyResult, "", "not ").ToString & "been " & ExtraMessage & "d.")

        ' The combo is rebuilt from the log list in UK date format and reselects its last entry.
        ' If the list comes back empty, SelectedIndex is -1 and RefreshLog leaves the box empty.
        cmbMain1.Items.Clear()
        cmbMain1.Items.AddRange(MyLog.GetLogList(Log.ListTypes.UKDateFormat))
        cmbMain1.SelectedIndex = cmbMain1.Items.Count - 1
        RefreshLog(New Object, EventArgs.Empty)

    End Sub
    Private Sub SendErrorMessages(ByVal sender As Object, ByVal e As System.EventArgs)

        'Declarations
        Dim ErrorFiles() As String
        Dim TotalErrorFiles As Integer
        Dim TotalErrorFilesSent As Integer
        Dim MyAdd As AddAnS
        Dim FileNo As Integer
        Dim MyContents As String
        Dim MyThreadEmail As ThreadEmail
        Dim MyErrorReporting As ErrorReporting
        Dim MyReportUnit As ErrorReportUnit
        Dim SendResult As Boolean
        Dim sMessage As String


        ' The timer is turned off first so it cannot fire again while the dialogs below are open.
        ' It stays off on every exit path here.
        timerDoErrorMessages.Enabled = False

        'DATA INITIALISATION
        ErrorFiles = Directory.GetFiles(My.Settings.MyErrorFolder, "*.err", System.IO.SearchOption.TopDirectoryOnly)
        TotalErrorFiles = ErrorFiles.Length
        TotalErrorFilesSent = 0
        ' With no .err files in the top level of the error folder, the routine ends without asking
        ' anything.
        If TotalErrorFiles < 1 Then Exit Sub

        'GO GET USER PERMISSION
        MyAdd = New AddAnS
        Select Case MsgBox("Cynodex has " & TotalErrorFiles & _
                " minor error message" & MyAdd.AddS(TotalErrorFiles) & _
                " waiting to be reported" & ControlChars.CrLf & _
                "back to the development team at Cynodex. Allowing these" & ControlChars.CrLf & _
                "reports helps us track down and eradicate the annoying" & ControlChars.CrLf & _
                "glitches experienced by PC users." & ControlChars.CrLf & _
                ControlChars.CrLf & _
                "Would it be OK if I transmitted them now?" & ControlChars.CrLf & ControlChars.CrLf & _
                "I will inform you of the result as soon as I have finished.", _
                MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Please Confirm ...")
            Case MsgBoxResult.Yes
                'no code
            Case Else
                ' Any answer other than Yes leaves all files in place and saves no date.
                Exit Sub
        End Select

        'DO THE ERROR MESSAGES
        For FileNo = 0 To UBound(ErrorFiles)
            ' An error while handling one file is passed to the filter or swallowed, and the loop
            ' moves on to the next file.
            Try
                ' MyCrashOut is checked before and after each send, so a crash-out stops the loop
                ' between files.
                If MyCrashOut Then Exit For

                'GO READ IN AN ERROR MESSAGE
                MyErrorReporting = New ErrorReporting
                ' Each .err file is deserialised into a report unit. Its method name, message and
                ' stack trace go into the body alongside the user's name, email, ID and the
                ' current time.
                MyReportUnit = MyErrorReporting.DeserialiseReport(ErrorFiles(FileNo))
                MyContents = "Cynodex Error Report" & ControlChars.CrLf & ControlChars.CrLf & _
                        "Report from: " & GetUser() & " (" & GetEmail() & ")" & ControlChars.CrLf & _
                        "Users ID:" & GetID() & ControlChars.CrLf & _
                        "Report time: " & Now.ToString("d MMM yyyy HH:mm:ss") & ControlChars.CrLf & _
                        ControlChars.CrLf & "Error reported in method: " & MyReportUnit.MethodName & ControlChars.CrLf & _
                        "Error message: " & MyReportUnit.ErrorMessage & ControlChars.CrLf & _
                        "Stack trace info: " & MyReportUnit.StackTrace & _
                        ControlChars.CrLf & ControlChars.CrLf & _
                        "Kindest regards" & ControlChars.CrLf & "Cynodex User"

                'SET UP EMAIL INFO AND SEND MESSAGE
                MyThreadEmail = New ThreadEmail
                ' The ErrorOccurred handler is attached for this one email and removed once the
                ' send and file delete are done.
                AddHandler MyThreadEmail.ErrorOccurred, AddressOf Globals.SendErrMessage
                With MyThreadEmail

                    'Message Header Items
                    .EmailTo = "Cynodex Development <errorreports@mail.example>"
                    .EmailFrom = GetUser() & " " & GetEmail() & " <devteam@mail.example>"
                    .EmailSubject = "Error Report from " & GetUser()
                    .EmailPriority = System.Net.Mail.MailPriority.High

                    'Information how to send email
                    .SMTPHost = My.Settings.SMTPHost
                    .SMTPTimeout = 20
                    .SMTPUserName = "devteam@mail.example"
                    .SMTPPassword = "<SMTP_PASSWORD>"

                    'Message body
                    .EmailMessage = MyContents

                End With
                SendResult = MyThreadEmail.SendEmail()
                ' The log uses a 1-based number, so the first file is logged as message #1.
                MyLog.Add("Error message #" & (FileNo + 1).ToString & " was " & IIf(SendResult, "", "not ").ToString & "sent to Cynodex development.")


                'DELETE ERROR FILE WHEN SUCESSFULLY SENT
                If SendResult Then
                    ' A file is deleted only after a successful send. Under InIDE the user is
                    ' asked first, but the sent count rises even if the file is kept.
                    If My.Settings.InIDE Then
                        If MsgBox("Delete the error message file, my master?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Please Confirm File Delete") = MsgBoxResult.Yes Then Kill(ErrorFiles(FileNo))
                    Else
                        Kill(ErrorFiles(FileNo))
                    End If
                    TotalErrorFilesSent += 1
                End If
                RemoveHandler MyThreadEmail.ErrorOccurred, AddressOf Globals.SendErrMessage
                If MyCrashOut Then Exit For
            Catch ex As Exception When SendErrorMessage(ex)

            Catch ex As Exception
            End Try
        Next FileNo
        ' After a crash-out, no summary is shown and no send date is saved.
        If MyCrashOut Then Exit Sub

        'INFORM THE USER OF THE RESULT
        sMessage = IIf(TotalErrorFilesSent = TotalErrorFiles, "All " & TotalErrorFiles.ToString, TotalErrorFilesSent.ToString & _
            " out of " & TotalErrorFiles.ToString).ToString
        ' Example: 2 of 3 sent reads "2 out of 3 message…", while 3 of 3 reads "All 3 message…".
        ' The suffix is based on the total, not on the sent count.
        MsgBox(sMessage & " message" & MyAdd.AddS(TotalErrorFiles) & " sent.", MsgBoxStyle.Information, "FYI")

        If My.Settings.InIDE Then
            If MsgBox("Do you want to save the date of the last error send, my master?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Please Confirm ...") <> MsgBoxResult.Yes Then Exit Sub
        End If
        ' The date is saved even when only some or none of the files were sent.
        My.PersistantSettings.LastErrorsSent = Today
        My.PersistantSettings.Save()

    End Sub

#End Region

    ''' <summary>
    ''' Values are explicit, not sequential: 6 is unused, Welcome (15) is listed after
    ''' User_Information (16), and Uninitialised is 100.
    ''' </summary>
    Public Enum MainFormStyles As Integer
        Biorhythm_Predictions = 0
        Compatibility = 1
        Data_Entry = 2
        Data_Report = 3
        Disclaimer = 4
        Extras = 5
        Fertility_Predictions = 7
        Logs = 8
        Options = 9
        Period_Predictions = 10
        Predictions = 11
        Registration = 12
        Software = 13
        System_Information = 14
        User_Information = 16
        Uninitialised = 100
        Welcome = 15
    End Enum

End Class
