Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Windows


Public Class CynodexDownloads
    ' Components used
    ' Declarations
    Public Event AddLogEntry(ByVal LogEntry As String)
    Private m_WebURL As String = String.Empty
    Private m_LocalURL As String = String.Empty
    Private m_CynodexUpdateFile As String = Forms.Application.StartupPath + "\upd\Cynodex.exe"
    Private m_SoftwareUpdaterFile As String = Forms.Application.StartupPath + "\SoftwareUpdater.exe"

    ' Methods
    Friend Function DownloadUpdateFiles() As Boolean    ' This routine downloads both files required for new Cynodex application version
        ' Download Updated Cynodex
        DownloadUpdateFile()

        ' Download Update for software updater
        DownloadSoftwareUpdater()
        Return False
    End Function

    Public Function DownloadUpdateFile() As Boolean
        ' Initialise Local Storage
        Dim Result As Boolean

        RaiseEvent AddLogEntry("  ")
        RaiseEvent AddLogEntry("Starting check for new Cynodex update file to download ...")
        Result = DownloadUpdate()

        ' Return value
        RaiseEvent AddLogEntry("Ending check for new Cynodex update file to download")
        Return Result
    End Function

    Public Function ForceDownloadOfUpdateFile() As Boolean
        ' Initialise Local Storage
        Dim MyThread As Thread

        ' Get URL for Cynodex version
        m_WebURL = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\Version", "LatestLocation", "").ToString

        ' Check URL
        If m_WebURL Like "www.?*" = False Then Return False

        ' Get Location of Cynodex Version update file
        m_LocalURL = m_CynodexUpdateFile
        If m_LocalURL Like "?:\?*" = False Then Return False

        ' Attempt downloading of file
        Try
            MyThread = New Thread(AddressOf GetUpdateFile)
            MyThread.Start()
            MyThread.Join(60000)
        Catch ex As Exception
            Return False
        End Try
        Return File.Exists(m_CynodexUpdateFile)
    End Function

    Public Function DownloadSoftwareUpdater() As Boolean
        ' Initialise Local Storage
        RaiseEvent AddLogEntry("  ")
        RaiseEvent AddLogEntry("Starting check for new software updater file to download ...")
        DownloadUpdater()

        ' Return value
        RaiseEvent AddLogEntry("Ending check for new softare updater file to download")
        Return File.Exists(m_SoftwareUpdaterFile)
    End Function

    Private Function DownloadUpdate() As Boolean
        ' Initialise Local Storage
        Dim Current As String
        Dim Latest As String
        Dim MyThread As Thread

        ' Check if update file already exists
        If File.Exists(m_CynodexUpdateFile) Then
            RaiseEvent AddLogEntry("Ending check as new Cynodex update file has been downloaded")
            Return True
        End If

        ' Get variables to compare
        Latest = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\Version", "Latest", "").ToString

        ' Check layout of Latest Version number
        If Latest Like My.Settings.SVFormat = False Then
            RaiseEvent AddLogEntry("  Latest Version: " + Latest)
            RaiseEvent AddLogEntry("  Ending check as no Cynodex updates have been downloaded")
            Return False
        End If

        ' Get current application version
        Current = My.Application.Info.Version.ToString

        ' Check layout of Current Version number
        If Current Like My.Settings.SVFormat = False Then
            RaiseEvent AddLogEntry("  Current Version = " + Current)
            RaiseEvent AddLogEntry("  Ending check as current version is incorrect")
            Return False
        End If

        ' Compare Latest with Current
        If Current = Latest Then
            RaiseEvent AddLogEntry("No new Cynodex updates are available")
            Return False
        End If

        ' Get Web URL for Cynodex version
        m_WebURL = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\Version", "LatestLocation", "").ToString

        ' Check Web URL
        If m_WebURL Like "www.?*" = False Then
            RaiseEvent AddLogEntry("Web URL for Sineto update file incorrect")
            RaiseEvent AddLogEntry("Web URL = " + m_WebURL)
            Return False
        End If

        ' Get local URL for Cynodex version
        m_LocalURL = m_CynodexUpdateFile

        ' Check Local URL
        If m_LocalURL Like "?:\?*" = False Then
            RaiseEvent AddLogEntry("Local URL for Sineto update file incorrect")
            RaiseEvent AddLogEntry("Local URL = " + m_LocalURL)
            Return False
        End If

        ' Start downloading new version
        RaiseEvent AddLogEntry("Starting download of new Cynodex application file ...")
        Try
            MyThread = New Thread(AddressOf GetUpdateFile)
            MyThread.Start()
            MyThread.Join(60000)
        Catch ex As Exception
            RaiseEvent AddLogEntry("  Error: " + ex.InnerException.ToString)
        Finally
            RaiseEvent AddLogEntry(IIf(File.Exists(m_CynodexUpdateFile) = True, "S", "Uns").ToString + "uccessfully downloaded new Cynodex application file")
        End Try

        ' Return result
        Return File.Exists(m_CynodexUpdateFile)
    End Function

    Public Function DownloadUpdater() As Boolean
        ' Initialise Local Storage
        Dim MyThread As Thread

        ' Check if updater file already exists
        If File.Exists(m_SoftwareUpdaterFile) Then
            RaiseEvent AddLogEntry("Software updater file version is current")
            Return True
        End If

        ' Get Web URL for software updater file
        m_WebURL = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\Version", "LatestUpdaterLocation", "").ToString

        ' Check Web URL
        If m_WebURL Like "www.?*" = False Then
            RaiseEvent AddLogEntry("Web URL for software updater file incorrect")
            RaiseEvent AddLogEntry("Web URL = " + m_WebURL)
            Return False
        End If

        ' Get local URL for software updater file
        m_LocalURL = m_SoftwareUpdaterFile

        ' Check Local URL
        If m_LocalURL Like "?:\?*" = False Then
            RaiseEvent AddLogEntry("Local URL for software updater file incorrect")
            RaiseEvent AddLogEntry("Local URL = " + m_LocalURL)
            Return False
        End If

        ' Start downloading new version
        RaiseEvent AddLogEntry("Starting download of new software updater file ...")
        Try
            MyThread = New Thread(AddressOf GetUpdateFile)
            MyThread.Start()
            MyThread.Join(60000)
        Catch ex As Exception
            RaiseEvent AddLogEntry("  Error: " + ex.InnerException.ToString)
            Return False
        Finally
            RaiseEvent AddLogEntry(IIf(File.Exists(m_SoftwareUpdaterFile) = True, "S", "Uns").ToString + "uccessfully downloaded new uoftware updater file")
        End Try

        ' Return result
        Return File.Exists(m_SoftwareUpdaterFile)
    End Function

    Private Sub GetUpdateFile()
        ' Initialise Local Storage
        Dim MyWebClient As WebClient
        Dim Folder As String

        ' Check if Web URL has been set
        If m_WebURL = "" Then Exit Sub

        ' Check if Local URL has been set
        If m_LocalURL Like "?:\*" = False Then Exit Sub

        ' Prefix Web URL with "www." and "https://"
        If m_WebURL.StartsWith("www.") = False Then m_WebURL = "www." + m_WebURL
        If m_WebURL.StartsWith("https://") = False Then m_WebURL = "https://" + m_WebURL

        ' Create WebClient Object
        MyWebClient = New WebClient

        ' Make sure that folder for file exists
        Folder = Path.GetDirectoryName(m_LocalURL)
        Try
            If Directory.Exists(Folder) = False Then Directory.CreateDirectory(Folder)
        Catch ex As Exception
            RaiseEvent AddLogEntry("Could not create folder for new Cynodex update file")
            RaiseEvent AddLogEntry("Folder: " + Folder)
            Exit Sub
        End Try

        ' Make sure that old update file has been deleted
        Try
            If File.Exists(m_LocalURL) = True Then Kill(m_LocalURL)
            If File.Exists(m_LocalURL) = True Then Exit Sub
        Catch ex As Exception
            RaiseEvent AddLogEntry("Could not delete old Cynodex update file")
            RaiseEvent AddLogEntry("File: " + m_LocalURL)
            Exit Sub
        End Try

        ' Download Update file under a temporary name, given its own once complete, so a download
        ' still running when the caller stops waiting is not taken for a finished one
        Try
            MyWebClient.DownloadFile(m_WebURL, m_LocalURL & ".part")
            File.Move(m_LocalURL & ".part", m_LocalURL)
        Catch ex As Exception
            RaiseEvent AddLogEntry("Could not download new Cynodex update file")
            RaiseEvent AddLogEntry("File: " + m_WebURL)
        End Try
    End Sub

    ' Public Properties
    ReadOnly Property CynodexUpdateFile() As String
        Get
            Return m_CynodexUpdateFile
        End Get
    End Property

    ReadOnly Property SoftwareUpdaterFile() As String
        Get
            Return m_SoftwareUpdaterFile
        End Get
    End Property
End Class
