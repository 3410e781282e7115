' Keeps the program's settings in shared fields and copies them to and from a text file of
' Name=Value lines in the folder given by My.Settings.MyDataFolder. Load takes the file's lines
' from GetData and overwrites each field whose key it finds, while Save rewrites the whole file
' from the current field values. The keys are the names of the Settings enum, which both methods
' turn into text with ToString, so the two methods must keep using the same names and separator.
' Exceptions caught inside Load, Save and GetData are passed to ExceptionOccurred by LogError and
' then swallowed, so callers mostly see only the Boolean results.
Imports System.IO

Namespace My
''' <summary>
''' Every member is Shared, so the whole program works with one copy of each setting and never needs
''' an instance.
''' </summary>
Public Class PersistantSettings
    
    'Events
    Public Shared Event ExceptionOccurred(ex As Exception)
    'File Stream
    Private Shared m_MainSeparator As String = "="
    Private Shared m_SubSeparator As String = "|"
    ''' <summary>
    ''' Evaluated once, when the class's shared fields are first initialised, so a later change to
    ''' My.Settings.MyDataFolder does not move the file; a folder value of Data gives
    ''' Data\Settings.txt.
    ''' </summary>
    Private Shared m_SettingsFile As String = My.Settings.MyDataFolder & "\Settings.txt"
    'Settings
    Private Shared m_PeriodsRecorded As Integer
    Private Shared m_AllowDataCollection As Boolean
    Private Shared m_AllowErrorReporting As Boolean
    Private Shared m_FirstMain As Boolean
    Private Shared m_FirstUserInformation As Boolean
    Private Shared m_FirstPeriods As Boolean
    Private Shared m_FirstBiorhythm As Boolean
    Private Shared m_FirstFertility As Boolean
    Private Shared m_DisclaimerRead As Boolean
    Private Shared m_ShowCalendarBorder As Boolean
    ''' <summary>
    ''' Dates that are never set or loaded hold Date's default value, and Save writes that value out
    ''' like any other date.
    ''' </summary>
    Private Shared m_LastRegistration As Date
    Private Shared m_LastVote As Date
    Private Shared m_LastUpdate As Date
    Private Shared m_LastOfferedUpdate As Date
    Private Shared m_LastErrorsSent As Date
    Private Shared m_LogsToKeep As Integer
    ''' <summary>
    ''' String settings start as Nothing; Save writes them with an empty value, so after a Save and
    ''' a Load they come back as an empty string rather than Nothing.
    ''' </summary>
    Private Shared m_WindowsLicenceKey As String
    Private Shared m_UserCount As String
    Private Shared m_Biorhythms As String
    Private Shared m_DynamicFTP As String
    'Enums 
    Public Enum Settings
        ''' <summary>
        ''' Each member's name, via ToString, is the key before the separator, so renaming a member
        ''' changes the key and values saved under the old name stop loading; member order does not
        ''' matter to the file.
        ''' </summary>
        PeriodsRecorded
        AllowDataCollection
        AllowErrorReporting
        FirstMain
        FirstUserInformation
        FirstPeriods
        FirstBiorhythm
        FirstFertility
        DisclaimerRead
        ShowCalendarBorder
        LastRegistration
        LastVote
        LastUpdate
        LastOfferedUpdate
        LastErrorsSent
        LogsToKeep
        WindowsLicenceKey
        UserCount
        Biorhythms
        DynamicFTP
    End Enum

    ''' <summary>
    ''' Reads the settings file and overwrites each field whose key appears in it. Fields with no
    ''' line keep their current values, unknown lines are ignored, and lines may come in any order.
    ''' Returns True when the file held settings to read.
    ''' </summary>
    Public Shared Function Load() As Boolean
        'Read File
        Dim str() As String = GetData()
        ' GetData returns Nothing for an empty or newly created file, in which case no field
        ' changes and the method returns False.
        If Not str Is Nothing Then
            For ipos As Integer = 0 To UBound(str)
                ' Each line has its own Try, so a line that fails to split or convert is reported
                ' through LogError and skipped while later lines still load, and the field it
                ' targeted keeps its earlier value.
                Try
                    ' A line matches when it begins with the key, and Split keeps only the text
                    ' between the first and second separator; PeriodsRecorded=12 gives 12, while a
                    ' line with no separator leaves index 1 out of range and throws.
                    If str(ipos).StartsWith(Settings.PeriodsRecorded.ToString) Then
                        m_PeriodsRecorded = CInt(Split(str(ipos), m_MainSeparator)(1))
                    End If
                    If str(ipos).StartsWith(Settings.AllowDataCollection.ToString) Then
                        ' CBool accepts the True and False text that Boolean.ToString writes in
                        ' Save.
                        m_AllowDataCollection = CBool(Split(str(ipos), m_MainSeparator)(1))
                    End If
                    If str(ipos).StartsWith(Settings.AllowErrorReporting.ToString) Then
                        m_AllowErrorReporting = CBool(Split(str(ipos), m_MainSeparator)(1))
                    End If
                    If str(ipos).StartsWith(Settings.FirstMain.ToString) Then
                        m_FirstMain = CBool(Split(str(ipos), m_MainSeparator)(1))
                    End If
                    If str(ipos).StartsWith(Settings.FirstUserInformation.ToString) Then
                        m_FirstUserInformation = CBool(Split(str(ipos), m_MainSeparator)(1))
                    End If
                    If str(ipos).StartsWith(Settings.FirstPeriods.ToString) Then
                        m_FirstPeriods = CBool(Split(str(ipos), m_MainSeparator)(1))
                    End If
                    If str(ipos).StartsWith(Settings.FirstBiorhythm.ToString) Then
                        m_FirstBiorhythm = CBool(Split(str(ipos), m_MainSeparator)(1))
                    End If
                    If str(ipos).StartsWith(Settings.FirstFertility.ToString) Then
                        m_FirstFertility = CBool(Split(str(ipos), m_MainSeparator)(1))
                    End If
                    If str(ipos).StartsWith(Settings.DisclaimerRead.ToString) Then
                        m_DisclaimerRead = CBool(Split(str(ipos), m_MainSeparator)(1))
                    End If
                    If str(ipos).StartsWith(Settings.ShowCalendarBorder.ToString) Then
                        m_ShowCalendarBorder = CBool(Split(str(ipos), m_MainSeparator)(1))
                    End If
                    If str(ipos).StartsWith(Settings.LastRegistration.ToString) Then
                        ' CDate parses with the current culture, as Date.ToString formatted it in
                        ' Save, so a file written under one date format may not read back under
                        ' another.
                        m_LastRegistration = CDate(Split(str(ipos), m_MainSeparator)(1))
                    End If
                    If str(ipos).StartsWith(Settings.LastVote.ToString) Then
                        m_LastVote = CDate(Split(str(ipos), m_MainSeparator)(1))
                    End If
                    If str(ipos).StartsWith(Settings.LastUpdate.ToString) Then
                        m_LastUpdate = CDate(Split(str(ipos), m_MainSeparator)(1))
                    End If
                    If str(ipos).StartsWith(Settings.LastOfferedUpdate.ToString) Then
                        m_LastOfferedUpdate = CDate(Split(str(ipos), m_MainSeparator)(1))
                    End If
                    If str(ipos).StartsWith(Settings.LastErrorsSent.ToString) Then
                        m_LastErrorsSent = CDate(Split(str(ipos), m_MainSeparator)(1))
                    End If
                    If str(ipos).StartsWith(Settings.LogsToKeep.ToString) Then
                        m_LogsToKeep = CInt(Split(str(ipos), m_MainSeparator)(1))
                    End If
                    If str(ipos).StartsWith(Settings.WindowsLicenceKey.ToString) Then
                        ' String values are taken as read, with no conversion, so a line ending in
                        ' the separator yields an empty string.
                        m_WindowsLicenceKey = Split(str(ipos), m_MainSeparator)(1)
                    End If
                    If str(ipos).StartsWith(Settings.UserCount.ToString) Then
                        m_UserCount = Split(str(ipos), m_MainSeparator)(1)
                    End If
                    If str(ipos).StartsWith(Settings.Biorhythms.ToString) Then
                        m_Biorhythms = Split(str(ipos), m_MainSeparator)(1)
                    End If
                    If str(ipos).StartsWith(Settings.DynamicFTP.ToString) Then
                        m_DynamicFTP = Split(str(ipos), m_MainSeparator)(1)
                    End If
                Catch ex As Exception When LogError(ex)

                Catch ex As Exception
                End Try
            Next
        End If
        ' The result only says whether GetData found any lines; it is True even if every line
        ' failed to parse.
        Return Not str Is Nothing
    End Function


    ''' <summary>
    ''' Writes one line per setting in enum order, every field whether changed or not, and returns
    ''' True only after all lines are written.
    ''' </summary>
    Public Shared Function Save() As Boolean
        ' Any exception is first raised through ExceptionOccurred by the LogError filter, which
        ' returns False, so it falls to the plain Catch and the method returns False.
        Try
            ' Opening a StreamWriter on a path creates the file or truncates an existing one, so
            ' any line not written below is gone from the file.
            Using s As New System.IO.StreamWriter(m_SettingsFile)
                'Save Settings
                s.WriteLine(Settings.PeriodsRecorded.ToString & m_MainSeparator & m_PeriodsRecorded.ToString)
                s.WriteLine(Settings.AllowDataCollection.ToString & m_MainSeparator & m_AllowDataCollection.ToString)
                s.WriteLine(Settings.AllowErrorReporting.ToString & m_MainSeparator & m_AllowErrorReporting.ToString)
                s.WriteLine(Settings.FirstMain.ToString & m_MainSeparator & m_FirstMain.ToString)
                s.WriteLine(Settings.FirstUserInformation.ToString & m_MainSeparator & m_FirstUserInformation.ToString)
                s.WriteLine(Settings.FirstPeriods.ToString & m_MainSeparator & m_FirstPeriods.ToString)
                s.WriteLine(Settings.FirstBiorhythm.ToString & m_MainSeparator & m_FirstBiorhythm.ToString)
                s.WriteLine(Settings.FirstFertility.ToString & m_MainSeparator & m_FirstFertility.ToString)
                s.WriteLine(Settings.DisclaimerRead.ToString & m_MainSeparator & m_DisclaimerRead.ToString)
                s.WriteLine(Settings.ShowCalendarBorder.ToString & m_MainSeparator & m_ShowCalendarBorder.ToString)
                ' Date.ToString uses the current culture's format, which Load relies on when it
                ' parses with CDate.
                s.WriteLine(Settings.LastRegistration.ToString & m_MainSeparator & m_LastRegistration.ToString)
                s.WriteLine(Settings.LastVote.ToString & m_MainSeparator & m_LastVote.ToString)
                s.WriteLine(Settings.LastUpdate.ToString & m_MainSeparator & m_LastUpdate.ToString)
                s.WriteLine(Settings.LastOfferedUpdate.ToString & m_MainSeparator & m_LastOfferedUpdate.ToString)
                s.WriteLine(Settings.LastErrorsSent.ToString & m_MainSeparator & m_LastErrorsSent.ToString)
                s.WriteLine(Settings.LogsToKeep.ToString & m_MainSeparator & m_LogsToKeep.ToString)
                ' A Nothing string concatenates as empty text, giving a line such as
                ' WindowsLicenceKey= with nothing after the separator.
                s.WriteLine(Settings.WindowsLicenceKey.ToString & m_MainSeparator & m_WindowsLicenceKey)
                s.WriteLine(Settings.UserCount.ToString & m_MainSeparator & m_UserCount)
                s.WriteLine(Settings.Biorhythms.ToString & m_MainSeparator & m_Biorhythms)
                s.WriteLine(Settings.DynamicFTP.ToString & m_MainSeparator & m_DynamicFTP)
                s.Close()
            End Using
            Return True
        Catch ex As Exception When LogError(ex)
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns every line of the settings file, or Nothing when the file has no lines.
    ''' </summary>
    Private Shared Function GetData() As String()
        'This function is designed to return the entire file given
        'the files path and name. This accounts for the chance that 
        'there is no file created yet.
        Dim SettingsItems As New List(Of String)
        ' OpenOrCreate makes an empty file when none exists, so a first run reads zero lines
        ' instead of failing; the open sits before the Try, so an error here, such as a missing
        ' folder, propagates to Load's caller.
        Dim fs As New FileStream(m_SettingsFile, FileMode.OpenOrCreate, FileAccess.Read)
        Dim sr As New StreamReader(fs)
        Try
            ' A read error ends the loop but keeps the lines already read, and those are still
            ' returned.
            While Not sr.EndOfStream
                SettingsItems.Add(sr.ReadLine)
            End While
        Catch ex As Exception When LogError(ex)
        Catch ex As Exception
        Finally
            ' Closing the reader also closes the FileStream beneath it, releasing the file so Save
            ' can open it for writing.
            sr.Close()
        End Try
        ' An empty list becomes Nothing, which Load treats as no settings and reports by returning
        ' False.
        If SettingsItems.Count < 1 Then
            Return Nothing
        End If
        Return SettingsItems.ToArray
    End Function
    ''' <summary>
    ''' Serves as an exception filter: it raises ExceptionOccurred while the exception is still in
    ''' flight and returns False so its Catch never matches and the next Catch handles it. Filters
    ''' run before the Try's Finally, so in GetData handlers run while the reader is still open.
    ''' </summary>
    Private Shared Function LogError(ex As Exception) As Boolean
        RaiseEvent ExceptionOccurred(ex)
        Return False
    End Function
#Region "Properties"
    ''' <summary>
    ''' Each property reads or writes its field in memory only; nothing reaches the file until Save
    ''' is called.
    ''' </summary>
    Public Shared Property PeriodsRecorded() As Integer
        Get
            Return m_PeriodsRecorded
        End Get
        Set(ByVal value As Integer)
            m_PeriodsRecorded = value
        End Set
    End Property
    Public Shared Property AllowDataCollection() As Boolean
        Get
            Return m_AllowDataCollection
        End Get
        Set(ByVal value As Boolean)
            m_AllowDataCollection = value
        End Set
    End Property
    Public Shared Property AllowErrorReporting() As Boolean
        Get
            Return m_AllowErrorReporting
        End Get
        Set(ByVal value As Boolean)
            m_AllowErrorReporting = value
        End Set
    End Property
    Public Shared Property FirstMain() As Boolean
        Get
            Return m_FirstMain
        End Get
        Set(ByVal value As Boolean)
            m_FirstMain = value
        End Set
    End Property
    Public Shared Property FirstUserInformation() As Boolean
        Get
            Return m_FirstUserInformation
        End Get
        Set(ByVal value As Boolean)
            m_FirstUserInformation = value
        End Set
    End Property
    Public Shared Property FirstPeriods() As Boolean
        Get
            Return m_FirstPeriods
        End Get
        Set(ByVal value As Boolean)
            m_FirstPeriods = value
        End Set
    End Property
    Public Shared Property FirstBiorhythm() As Boolean
        Get
            Return m_FirstBiorhythm
        End Get
        Set(ByVal value As Boolean)
            m_FirstBiorhythm = value
        End Set
    End Property
    Public Shared Property FirstFertility() As Boolean
        Get
            Return m_FirstFertility
        End Get
        Set(ByVal value As Boolean)
            m_FirstFertility = value
        End Set
    End Property
    Public Shared Property DisclaimerRead() As Boolean
        Get
            Return m_DisclaimerRead
        End Get
        Set(ByVal value As Boolean)
            m_DisclaimerRead = value
        End Set
    End Property
    Public Shared Property ShowCalendarBorder() As Boolean
        Get
            Return m_ShowCalendarBorder
        End Get
        Set(ByVal value As Boolean)
            m_ShowCalendarBorder = value
        End Set
    End Property
    Public Shared Property LastRegistration() As Date
        Get
            Return m_LastRegistration
        End Get
        Set(ByVal value As Date)
            m_LastRegistration = value
        End Set
    End Property
    Public Shared Property LastVote() As Date
        Get
            Return m_LastVote
        End Get
        Set(ByVal value As Date)
            m_LastVote = value
        End Set
    End Property
    Public Shared Property LastUpdate() As Date
        Get
            Return m_LastUpdate
        End Get
        Set(ByVal value As Date)
            m_LastUpdate = value
        End Set
    End Property
    ''' <summary>
    ''' Stored under the key LastOfferedUpdate in the file, though the property is named
    ''' LastUpdateOffered.
    ''' </summary>
    Public Shared Property LastUpdateOffered() As Date
        Get
            Return m_LastOfferedUpdate
        End Get
        Set(ByVal value As Date)
            m_LastOfferedUpdate = value
        End Set
    End Property
    Public Shared Property LastErrorsSent() As Date
        Get
            Return m_LastErrorsSent
        End Get
        Set(ByVal value As Date)
            m_LastErrorsSent = value
        End Set
    End Property
    Public Shared Property LogsToKeep() As Integer
        Get
            Return m_LogsToKeep
        End Get
        Set(ByVal value As Integer)
            m_LogsToKeep = value
        End Set
    End Property
    Public Shared Property WindowsLicenceKey() As String
        Get
            Return m_WindowsLicenceKey
        End Get
        Set(ByVal value As String)
            m_WindowsLicenceKey = value
        End Set
    End Property
    Public Shared Property UserCount() As String
        Get
            Return m_UserCount
        End Get
        Set(ByVal value As String)
            m_UserCount = value
        End Set
    End Property
    Public Shared Property Biorhythms() As String
        Get
            Return m_Biorhythms
        End Get
        Set(ByVal value As String)
            m_Biorhythms = value
        End Set
    End Property
    Public Shared Property DynamicFTP() As String
        Get
            Return m_DynamicFTP
        End Get
        Set(ByVal value As String)
            m_DynamicFTP = value
        End Set
    End Property
#End Region
End Class
End Namespace
