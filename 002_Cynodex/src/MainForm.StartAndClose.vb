Imports System.IO
Imports Microsoft.Win32

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Start Up "

    ''' <summary>
    ''' One instance serves the daily check at start and the version link's check on Options.
    ''' </summary>
    Private m_Updates As CynodexUpdates

    Private Sub CynodexStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Data folders and the settings come first, since everything below reads them
        For Each Folder As String In New String() {My.Settings.MyDataFolder, My.Settings.MyBackUpFolder, My.Settings.MyErrorFolder}
            If Not Directory.Exists(Folder) Then Directory.CreateDirectory(Folder)
        Next
        AddHandler My.PersistantSettings.ExceptionOccurred, AddressOf Globals.SendErrMessage
        My.PersistantSettings.Load()
        MyLog.Add(" ")
        MyLog.Add("Starting Cynodex version " & My.Application.Info.Version.ToString)

        MyDialog = New MyDialogBox(Me)
        Me.Location = My.Settings.FormLocation

        ' GetUser, GetEmail and GetDOB need the User key to exist
        My.Computer.Registry.CurrentUser.CreateSubKey("Software\Contact Consultants\Cynodex\User").Close()
        EnsureIDData("ID", My.Settings.IDFormat)
        EnsureIDData("Key", My.Settings.LKorUCFormat)
        EnsureIDData("Unlock", My.Settings.LKorUCFormat)

        ' Unlock and trial status
        CheckUnlockCode()
        If MyStatus <> ApplicationStatus.Registered AndAlso TrialDaysRemaining() = 0 Then MyStatus = ApplicationStatus.TrialOver
        MyLog.Add("My status = " & MyStatus.ToString)

        ' Join what reports errors and log entries
        AddHandler Menses.ExceptionOccurred, AddressOf Globals.SendErrMessage
        AddHandler My.Computer.Network.NetworkAvailabilityChanged, AddressOf Globals.CheckNetwork
        AddHandler SystemEvents.SessionEnding, AddressOf Globals.SystemShuttingDown
        m_Updates = New CynodexUpdates
        AddHandler m_Updates.ExceptionOccurred, AddressOf Globals.SendErrMessage
        AddHandler m_Updates.AddLogEntry, AddressOf MyLog.Add
        Dim Downloads As New CynodexDownloads
        AddHandler Downloads.AddLogEntry, AddressOf MyLog.Add

        ' Import period data kept in the old format
        Dim OldDataFile As String = My.Settings.MyDataFolder & "\MyMenses.dat"
        If File.Exists(OldDataFile) Then
            If File.Exists(My.Settings.MyDataFile) Then Menses.DeserialiseMe(My.Settings.MyDataFile)
            If Globals.MyMenses Is Nothing Then Globals.MyMenses = New Menses(My.Settings.MyDataFile)
            MyLog.Add("Importing old period data from " & OldDataFile)
            Globals.MyMenses.AddOldData(OldDataFile)
        End If
        DeleteEmptyFolders(Application.StartupPath)

        CheckNetworkStatus()
        picHelp.Visible = True
        picNetwork.Visible = True
        picBuy.Visible = (MyStatus <> ApplicationStatus.Registered)

        ' Daily update check, then the update files when the internet is there
        m_Updates.DailyCheckForUpdates()
        If MyStatus = ApplicationStatus.Updating Then Exit Sub
        If My.Settings.WAN Then Downloads.DownloadUpdateFiles()

        timerDoErrorMessages.Enabled = My.PersistantSettings.AllowErrorReporting AndAlso _
                                       Directory.GetFiles(My.Settings.MyErrorFolder, "*.err").Length > 0

        ' First screen, from no screen at all
        m_CurrentFormStyle = MainFormStyles.Uninitialised
        If MyStatus = ApplicationStatus.TrialOver Then
            SetForm(MainFormStyles.Registration)
        ElseIf Not My.PersistantSettings.DisclaimerRead Then
            SetForm(MainFormStyles.Disclaimer)
        Else
            SetForm(MainFormStyles.Welcome)
        End If

    End Sub

    ''' <summary>
    ''' A new 16-digit ID: a non-zero digit, the drive serial without its sign, then random
    ''' digits. The leading digit keeps the length when the ID is stored as a number.
    ''' </summary>
    Private Function CreateID() As String
        Dim MyRandom As New Random
        Dim NewID As String = CStr(MyRandom.Next(1, 10)) & Replace(GetDriveSerial("C", 8), "-", "")
        Do While NewID.Length < 16
            NewID &= CStr(MyRandom.Next(0, 10))
        Loop
        Return NewID.Substring(0, 16)
    End Function

#End Region

#Region " Close Down "

    Private Sub CynodexQuit()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Every way out comes here: the settings and the period data are saved, and an update that
    ''' was accepted or downloaded hands over to the updater.
    ''' </summary>
    Private Sub CynodexClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        My.PersistantSettings.Save()
        If Not Globals.MyMenses Is Nothing Then Globals.MyMenses.SerialiseMe()
        My.Settings.Save()
        If MyStatus = ApplicationStatus.Updating OrElse MyStatus = ApplicationStatus.DownloadUpdate Then
            MyLog.Add("Starting the software updater")
            Process.Start(Path.Combine(Application.StartupPath, "SoftwareUpdater.exe"))
        End If
        MyLog.Add("Ending Cynodex")
    End Sub

#End Region

End Class
