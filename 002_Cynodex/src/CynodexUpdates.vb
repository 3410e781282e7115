Imports System.IO

Public Class CynodexUpdates

#Region "Events"
    Public Event AddLogEntry(ByVal LogEntry As String)
    Public Event ExceptionOccurred(ByVal ex As Exception)
#End Region

#Region "Members"
    Private m_CynodexUpdateFile As String = New CynodexDownloads().CynodexUpdateFile
    Private m_SoftwareUpdaterFile As String = New CynodexDownloads().SoftwareUpdaterFile
    Private m_LatestFileVersion As String
    Private m_LatestFileSize As Double
    Private m_CurrentFileVersion As String
    Private m_Result As Boolean
    Public Enum UpdateFiles
        Cynodex_Update = 1
        Software_Updater = 2
    End Enum
#End Region

#Region "Check files"
    ''' <summary>
    ''' <para>Daily maintenance on initial loading of Cynodex</para>
    ''' </summary>
    ''' <remarks>Called from form load</remarks>
    Public Sub DailyCheckForUpdates()

        RaiseEvent AddLogEntry(" ")
        RaiseEvent AddLogEntry("Starting daily maintenance")

        If MyStatus < ApplicationStatus.Starting Then
            RaiseEvent AddLogEntry("My status = " & MyStatus.ToString)
            RaiseEvent AddLogEntry("Updates check skipped as my status is incorrect")
        ElseIf Not My.Settings.WAN Then
            RaiseEvent AddLogEntry("Updates check skipped as no Internet connection available")
        ElseIf My.PersistantSettings.LastUpdate = Today Then
            RaiseEvent AddLogEntry("Last check: " & UKDate(My.PersistantSettings.LastUpdate, DisplayStyles.FullDate))
            RaiseEvent AddLogEntry("Daily updates check skipped as we have already checked today")
        Else
            ' use one Internet Request page to get update information
            CheckForUpdatesAvailable()

            CheckUpdateFile(UpdateFiles.Cynodex_Update, True)
            CheckUpdateFile(UpdateFiles.Software_Updater, True)

            If m_Result Then
                My.PersistantSettings.LastUpdate = Today
                My.PersistantSettings.Save()
            End If

        End If
        RequestUserUpdate()
        RaiseEvent AddLogEntry(" ")
        RaiseEvent AddLogEntry("Ending daily maintenance")
        RaiseEvent AddLogEntry(" ")
    End Sub

    ''' <summary>
    ''' <para>Check the web for available updates</para>
    ''' </summary>
    Public Sub CheckForUpdates()

        RaiseEvent AddLogEntry(" ")
        RaiseEvent AddLogEntry("Starting check for available updates")

        If MyStatus < ApplicationStatus.Starting Then
            RaiseEvent AddLogEntry("My status = " & MyStatus.ToString)
            RaiseEvent AddLogEntry("Updates check skipped as my status is incorrect")
        ElseIf Not My.Settings.WAN Then
            RaiseEvent AddLogEntry("Updates check skipped as no Internet connection available")
        ElseIf My.PersistantSettings.LastUpdate = Today Then
            RaiseEvent AddLogEntry("Last check: " & UKDate(My.PersistantSettings.LastUpdate, DisplayStyles.FullDate))
            RaiseEvent AddLogEntry("Daily updates check skipped as we have already checked today")
        Else
            ' use one Internet Request page to get update information
            CheckForUpdatesAvailable()

            If m_Result Then
                My.PersistantSettings.LastUpdate = Today
                My.PersistantSettings.Save()
            End If

        End If
        RaiseEvent AddLogEntry(" ")
        RaiseEvent AddLogEntry("Ending checdk for available updates")
        RaiseEvent AddLogEntry(" ")

    End Sub

    ''' <summary>
    ''' <para>Check both updater files to ensure they have not been deleted or moved by the users. If they have the updates
    ''' are aborted</para>
    ''' </summary>
    ''' <returns>A string containing error messages or an empty string if all is okay</returns>
    ''' <param name="WhichFile">The file to check</param>
    ''' <param name="LogAndKill">Set if you want to log and/or delete file(s) with errors</param>
    ''' <remarks>Called from DailyCheckForUpdates (Me)</remarks>
    Public Function CheckUpdateFile(ByVal WhichFile As UpdateFiles, ByVal LogAndKill As Boolean) As String

        Dim Description As String = String.Empty
        Dim UpdateFile As String = String.Empty

        Try
            Description = LCase(Replace(WhichFile.ToString, "_", " "))
            UpdateFile = CheckFile(WhichFile, LogAndKill, Description)

        Catch ex As Exception When LogException(ex)

        Catch ex As Exception
            Return "Unable to check file"

        End Try

        Return UpdateFile
    End Function

    ''' <summary>
    ''' <para>Start the internet request for update information and wait for it to finish</para>
    ''' </summary>
    ''' <remarks>Called from DailyCheckForUpdates and CheckForUpdates (Me)</remarks>
    Private Sub CheckForUpdatesAvailable()

        RaiseEvent AddLogEntry("  ")
        RaiseEvent AddLogEntry("Starting check for available updates")

        Try
            Dim updthrd As New System.Threading.Thread(AddressOf GetUpdateInformation)
            updthrd.Start()
            ' wait a maximum of 3 seconds on an unresponsive thread; the thread's own result counts too
            m_Result = updthrd.Join(3000) AndAlso m_Result
            RaiseEvent AddLogEntry("Update check" & CStr(IIf(m_Result, " completed successfully", " could not be completed (unknown problem)")))

        Catch ex As Exception
            RaiseEvent AddLogEntry("  Error: " & If(ex.InnerException, ex).ToString)

        Finally
            RaiseEvent AddLogEntry("Ending check for available updates")

        End Try

    End Sub

    ''' <summary>
    ''' <para>Make the internet request for update information</para>
    ''' </summary>
    ''' <remarks>Called from CheckForUpdatesAvailable (Me)</remarks>
    Private Sub GetUpdateInformation()

        Dim InfoArray As String()

        Try
            ' Get information from internet
            InfoArray = GetPageHTTP(My.Settings.UpdatePage & My.Application.Info.Version.ToString)

        Catch ex As Exception
            RaiseEvent AddLogEntry("  Error: " & If(ex.InnerException, ex).ToString)
            m_Result = False
            Exit Sub

        End Try

        If InfoArray Is Nothing OrElse UBound(InfoArray) < 5 Then
            ' insufficient data retrieved from web
            RaiseEvent AddLogEntry("  Insufficient data retrieved from web")
            m_Result = False
            Exit Sub

        End If

        Try
            ' put response items in registry 
            ' NOTE - No data collection required now as all done by the version page
            Dim Update As String = "HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\Version"
            Dim SplitItem As String()
            Dim LastCount As Integer = 0

            For LoadLoop As Integer = 0 To UBound(InfoArray)

                SplitItem = Split(InfoArray(LoadLoop) & "@@", "@")

                With My.Computer.Registry
                    If SplitItem(0) = "Latest" Then
                        .SetValue(Update, "Latest", SplitItem(1))
                        LastCount += 1
                    ElseIf SplitItem(0) = "LatestLocation" Then
                        .SetValue(Update, "LatestLocation", SplitItem(1))
                        LastCount += 1
                    ElseIf SplitItem(0) = "LatestFileSize" Then
                        .SetValue(Update, "LatestFileSize", SplitItem(1))
                        LastCount += 1
                    ElseIf SplitItem(0) = "LatestUpdater" Then
                        .SetValue(Update, "LatestUpdater", SplitItem(1))
                        LastCount += 1
                    ElseIf SplitItem(0) = "LatestUpdaterLocation" Then
                        .SetValue(Update, "LatestUpdaterLocation", SplitItem(1))
                        LastCount += 1
                    ElseIf SplitItem(0) = "LatestUpdaterFileSize" Then
                        .SetValue(Update, "LatestUpdaterFileSize", SplitItem(1))
                        LastCount += 1
                    ElseIf SplitItem(0) = "DynamicFTP" Then
                        My.PersistantSettings.DynamicFTP = SplitItem(1)
                        LastCount += 1
                    ElseIf SplitItem(0) = "UserCount" Then
                        My.PersistantSettings.UserCount = SplitItem(1)
                        LastCount += 1
                    End If
                End With
            Next

            m_Result = (LastCount > 5)

        Catch ex As Exception
            RaiseEvent AddLogEntry("  Error: " & If(ex.InnerException, ex).ToString)
            m_Result = False

        End Try

    End Sub
#End Region

#Region "Request user update action"
    ''' <summary>
    ''' <para>This assumes that an update configuration has been found on the web and that a new Cynodex-Update
    ''' file has been downloaded to the application folder</para>
    ''' </summary>
    Private Sub RequestUserUpdate()

        RaiseEvent AddLogEntry("  ")
        RaiseEvent AddLogEntry("Starting check for updates")

        ' See if an update file is available
        If File.Exists(m_CynodexUpdateFile) AndAlso _
           File.Exists(m_SoftwareUpdaterFile) Then
            RequestUpdate()
        Else
            RaiseEvent AddLogEntry("No updates are pending")
        End If

        RaiseEvent AddLogEntry("Ending Cynodex update file check")
    End Sub

    ''' <summary>
    ''' <para>Request user input to apply the update</para>
    ''' </summary>
    ''' <remarks>Called from RequestUserUpdate (Me)</remarks>
    Private Sub RequestUpdate()
        'check to see if < 1 week from last request
        If Math.Abs(DateDiff(DateInterval.Day, My.PersistantSettings.LastUpdateOffered, Today)) < 7 Then
            RaiseEvent AddLogEntry("Last Request: " & My.PersistantSettings.LastUpdateOffered.ToString("d/M/yyyy"))
            RaiseEvent AddLogEntry("Update request skipped as less than seven days since last request")
        Else
            Try
                Dim ActualVersion As String = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\Version", "Latest", "").ToString
                Dim Response As MsgBoxResult = MsgBox("Cynodex would like to update itself to the latest version (" & ActualVersion & ") which    " & vbCr & _
                                                                    "has already been downloaded to your PC. During the upgrade you may" & vbCr & _
                                                                    "receive security warnings from your PC, please dont worry, just allow" & vbCr & _
                                                                    "the updater (SoftwareUpdater.exe) to do its essential maintenance work." & vbCr & vbCr & "" & _
                                                                    "Please click 'OK' to allow the update or 'Cancel' to defer for seven days.", _
                                                                    MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, _
                                                                    "Cynodex Upgrade")
                If Response = MsgBoxResult.Ok Then
                    MyStatus = ApplicationStatus.Updating
                    RaiseEvent AddLogEntry("Beginning Cynodex update, closing down Cynodex ..")
                    My.Forms.MainForm.Close()
                Else
                    My.PersistantSettings.LastUpdateOffered = Today
                    My.PersistantSettings.Save()
                    RaiseEvent AddLogEntry("Cynodex update was declined by user")
                End If

            Catch ex As Exception
                RaiseEvent AddLogEntry("  Error: " & If(ex.InnerException, ex).ToString)
            End Try

        End If
    End Sub
#End Region

#Region "Check Update Files"
    ''' <summary>
    ''' <para>Gets a numbered page from the Internet, throws back a string with .HTML tags to be stripped out using replace</para>
    ''' </summary>
    ''' <returns>String array containing the data retrieved</returns>
    ''' <remarks>Called from GetUpdateInformation (Me)</remarks>
    Private Function GetPageHTTP(ByVal URL As String) As String()

        ' Pick up fresh data from web
        '-----------------------------------------

        Dim TheWholePage As String = ""
        Dim ThePage As String = ""
        Dim SplitUpPage As String()

        Try

            Using PageWebClient As New System.Net.WebClient, _
                  PageWebStream As Stream = PageWebClient.OpenRead(URL), _
                  PageReadStream As New StreamReader(PageWebStream, Text.Encoding.UTF8, False)
                TheWholePage = PageReadStream.ReadToEnd
            End Using

            ' Strip out everything not between non HTML tags
            ThePage = Split(TheWholePage, "*")(1) ' First occurance
            SplitUpPage = Split(ThePage, "#") ' Separate parts

        Catch ex As Exception When SendErrorMessage(ex)
            SplitUpPage = Nothing

        Catch ex As Exception
            SplitUpPage = Nothing

        End Try

        Return SplitUpPage

    End Function

    ''' <summary>
    ''' <para>Ensure the callers files are the correct ones</para>
    ''' </summary>
    ''' <param name="WhichFile">The file to check</param>
    ''' <param name="LogAndKill">Set if you want to log and/or delete file(s) with errors</param>
    ''' <returns>A string containing error messages or an empty string if all is okay</returns>
    ''' <remarks>Called from CheckUpdateFile (Me)</remarks>
    Private Function CheckFile(ByVal WhichFile As UpdateFiles, _
                               ByVal LogAndKill As Boolean, _
                               ByVal Description As String) As String

        Dim UpdateFile As String = String.Empty
        Dim SienFileInfo As IO.FileInfo
        Dim SienFileData As GetFileData

        Try
            UpdateFile = Choose(WhichFile, m_CynodexUpdateFile, m_SoftwareUpdaterFile).ToString
            ' The version page stored the latest version and size of each file
            With My.Computer.Registry
                m_LatestFileVersion = .GetValue("HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\Version", Choose(WhichFile, "Latest", "LatestUpdater").ToString, "").ToString
                m_LatestFileSize = Val(.GetValue("HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\Version", Choose(WhichFile, "LatestFileSize", "LatestUpdaterFileSize").ToString, "0"))
            End With

            If Not UpdateFile Like "?:\?*" Then
                Return "File name format incorrect"

            ElseIf Not File.Exists(UpdateFile) Then
                Return "No " & Description & " has been downloaded"

            End If

        Catch ex As Exception When LogException(ex)

        Catch ex As Exception
            Return "Could not check " & Description

        End Try

        SienFileInfo = New IO.FileInfo(UpdateFile)

        Try
            ' must be larger than 1k
            If SienFileInfo.Length < 1000 OrElse _
               m_LatestFileSize < 1000 OrElse _
               SienFileInfo.Length <> m_LatestFileSize Then

                If LogAndKill Then
                    Kill(UpdateFile)
                    Threading.Thread.Sleep(500)
                    RaiseEvent AddLogEntry("  The " & Description & " file: " & UpdateFile)
                    RaiseEvent AddLogEntry("  File size: " & SienFileInfo.Length & " bytes should be " & m_LatestFileSize & " bytes")
                    RaiseEvent AddLogEntry("  The " & Description & " file has incorrect size and will be deleted")
                    RaiseEvent AddLogEntry(IIf(File.Exists(UpdateFile), "  Failed to delete " & Description & " file", "  File was successfully deleted").ToString)

                End If

                Return "The " & Description & " file is the wrong size"
            End If

        Catch ex As Exception When LogException(ex)

        Catch ex As Exception
            If LogAndKill Then
                RaiseEvent AddLogEntry("  Error: " & If(ex.InnerException, ex).ToString)

            End If
            Return "The " & Description & " file was corrupt or damaged"

        End Try

        ' look at latest version
        Try
            If Not m_LatestFileVersion Like My.Settings.SVFormat Then
                If LogAndKill Then
                    RaiseEvent AddLogEntry("  Latest " & Description & " version: " & m_LatestFileVersion)
                End If
                If LogAndKill Then
                    RaiseEvent AddLogEntry("  Latest " & Description & " version setting format is incorrect")
                End If
                Return "Unable to check " & Description & " version"

            End If

        Catch ex As Exception When LogException(ex)

        Catch ex As Exception
            Return "Unable to check " & Description & " version"

        End Try

        SienFileData = New GetFileData(UpdateFile)

        Try
            m_CurrentFileVersion = SienFileData.GetData(UpdateFile, GetFileData.DataValues.FileVersion)

            If m_LatestFileVersion <> m_CurrentFileVersion Then

                If LogAndKill Then
                    Kill(UpdateFile)
                    Threading.Thread.Sleep(500)
                    RaiseEvent AddLogEntry("  The " & Description & " file: " & UpdateFile)
                    RaiseEvent AddLogEntry("  File version: " & m_CurrentFileVersion & " should be " & m_LatestFileVersion)
                    RaiseEvent AddLogEntry("  The " & Description & " file has incorrect version and will be deleted")
                    RaiseEvent AddLogEntry(IIf(File.Exists(UpdateFile), "  Failed to delete " & Description & " file", "  File was successfully deleted").ToString)

                End If

                Return "The " & Description & " file is the wrong version"

            End If

        Catch ex As Exception When LogException(ex)

        Catch ex As Exception
            If LogAndKill Then
                RaiseEvent AddLogEntry("  Error: " & If(ex.InnerException, ex).ToString)

            End If
            Return "Could not check " & Description & " file version"

        End Try

        Return String.Empty
    End Function
#End Region

    Private Function LogException(ByVal ex As Exception) As Boolean
        RaiseEvent ExceptionOccurred(ex)
        Return False
    End Function

#Region "Properties"
    Public ReadOnly Property LatestFileVersion() As String
        Get
            Return m_LatestFileVersion
        End Get
    End Property

    Public ReadOnly Property CurrentFileVersion() As String
        Get
            Return m_CurrentFileVersion
        End Get
    End Property
#End Region

End Class
