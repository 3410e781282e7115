' Computes biorhythm percentages from a birth date, writes exception reports to binary files and
' reads them back, and holds application-wide state and helpers for licensing, trial length,
' network status, date formatting and registry-stored user data. BiorhythmCalculator does all its
' work in its constructor and exposes the stored results, with GetStatus telling whether they were
' filled. ErrorReporting copies an exception into an ErrorReportUnit and serialises it to a
' timestamped file; SendErrorMessage in Globals wraps this and returns False so it can serve as a
' Catch filter that records an error without handling it. CheckUnlockCode reads three registry
' values, decodes two of them to dates with MTrim, and sets MyStatus to Registered when their gap
' matches a value derived from the ID.
Imports System.Threading
Imports System.Text
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization

Partial Public Class BiorhythmCalculator
    Private m_LastError As String = String.Empty
    Private m_BirthDate As Date = Today
    ''' <summary>
    ''' Starts on a fixed past date so the same-day check in CalculatePrediction does not skip the
    ''' first calculation.
    ''' </summary>
    Private m_PredictionDate As Date = #1/1/2000#
    ''' <summary>
    ''' Every result field starts at -1 and keeps it when the calculation exits early, which makes
    ''' GetStatus return False.
    ''' </summary>
    Private m_BiorhythmDaysAlive As Double = -1
    Private m_BiorhythmMalePrediction As Int32 = -1
    Private m_BiorhythmMindPrediction As Int32 = -1
    Private m_BiorhythmIntuitionPrediction As Int32 = -1
    Private m_BiorhythmAveragePrediction As Int32 = -1

    ''' <summary>
    ''' The only public constructor runs the whole calculation, so results and GetLastError are
    ''' ready as soon as the object exists.
    ''' </summary>
    Public Sub New(ByVal BirthDate As String)
        Me.CalculatePrediction(BirthDate)
    End Sub
    ''' <summary>
    ''' Validates and stores the birth date, computes three cycle percentages and their mean into
    ''' locals, and copies them into the fields only after every check passes, so a failed run never
    ''' leaves a partial set of results.
    ''' </summary>
    Private Sub CalculatePrediction(ByVal BirthDate As String)

        ' Skips recalculation when results for today are already stored.
        If m_PredictionDate = Today Then Exit Sub

        If Not CheckBirthDate(BirthDate) Then Exit Sub

        If Not IsDate(m_BirthDate) Then m_LastError = "Birth date not set" : Exit Sub

        ' Whole days between the birth date and today; a future birth date gives a negative count,
        ' which the next check rejects.
        Dim DaysAlive As Double = (DateDiff(DateInterval.Day, m_BirthDate, Today))

        ' Under 30 days sets the error text and leaves all results at -1.
        If DaysAlive < 30 Then m_LastError = "Subject has been alive for " & CStr(DaysAlive) & " days" : Exit Sub

        Dim PredictionDate As Date = Today

        Dim BiorhythmMalePrediction As Int32 = -1
        Dim BiorhythmMindPrediction As Int32 = -1
        Dim BiorhythmIntuitionPrediction As Int32 = -1
        Dim BiorhythmAveragePrediction As Int32 = -1

        ' Each value is the position in a cycle of 23, 28 or 38 days scaled to a percentage: for
        ' 10000 days alive, 10000 Mod 23 = 18, so (18 + 1) / 23 * 100 = 82.6, which CShort rounds
        ' to 83. The +1 keeps the lowest result at 100/38, rounded to 3, and the highest at
        ' exactly 100.
        BiorhythmMalePrediction = CShort(((DaysAlive Mod 23) + 1) / 23 * 100)
        BiorhythmMindPrediction = CShort(((DaysAlive Mod 28) + 1) / 28 * 100)
        BiorhythmIntuitionPrediction = CShort(((DaysAlive Mod 38) + 1) / 38 * 100)
        ' Mean of the three rounded values; with 83, 18 and 18 from 10000 days, 119 / 3 = 39.67
        ' rounds to 40.
        BiorhythmAveragePrediction = CShort((BiorhythmMalePrediction + _
                                           BiorhythmMindPrediction + _
                                           BiorhythmIntuitionPrediction) / 3)

        If BiorhythmMalePrediction < 0 OrElse BiorhythmMalePrediction > 100 Then Exit Sub
        If BiorhythmMindPrediction < 0 OrElse BiorhythmMindPrediction > 100 Then Exit Sub
        If BiorhythmIntuitionPrediction < 0 OrElse BiorhythmIntuitionPrediction > 100 Then Exit Sub
        If BiorhythmAveragePrediction < 0 OrElse BiorhythmAveragePrediction > 100 Then Exit Sub

        ' The error text is cleared only once a full set of results is stored.
        m_LastError = String.Empty
        m_PredictionDate = Today
        m_BiorhythmDaysAlive = DaysAlive
        m_BiorhythmMalePrediction = BiorhythmMalePrediction
        m_BiorhythmMindPrediction = BiorhythmMindPrediction
        m_BiorhythmIntuitionPrediction = BiorhythmIntuitionPrediction
        m_BiorhythmAveragePrediction = BiorhythmAveragePrediction

        ' Stores a readable summary, ordered Mind, Male, Intuition, Average, in persistent
        ' settings for use outside this class.
        My.PersistantSettings.Biorhythms = "Mind (" & _
              m_BiorhythmMindPrediction.ToString & "%)  Male (" & _
              m_BiorhythmMalePrediction.ToString & "%)  Intuition (" & _
              m_BiorhythmIntuitionPrediction.ToString & "%)  Average (" & _
              CStr(m_BiorhythmAveragePrediction) & "%)"

    End Sub

    ''' <summary>
    ''' Takes the date of birth as the user information screen stores it.
    ''' </summary>
    Private Function CheckBirthDate(ByVal BirthDate As String) As Boolean
        ' IsDate accepts any text the current culture can convert to a date; anything else leaves
        ' m_BirthDate unchanged and stops the calculation.
        If Not IsDate(BirthDate) Then
            m_LastError = "Birth date not set"
            Return False
        End If
        m_BirthDate = CDate(BirthDate)
        Return True
    End Function

    Public ReadOnly Property GetLastError() As String
        Get
            Return m_LastError
        End Get
    End Property

    Public ReadOnly Property MaleBiorhythmPrediction() As Int32
        Get
            Return m_BiorhythmMalePrediction
        End Get
    End Property
    Public ReadOnly Property MindBiorhythmPrediction() As Int32
        Get
            Return m_BiorhythmMindPrediction
        End Get
    End Property
    Public ReadOnly Property IntuitionBiorhythmPrediction() As Int32
        Get
            Return m_BiorhythmIntuitionPrediction
        End Get
    End Property
    Public ReadOnly Property AverageBiorhythmPrediction() As Int32
        Get
            Return m_BiorhythmAveragePrediction
        End Get
    End Property

    ''' <summary>
    ''' True only when every stored result is at least 1, which holds after a successful calculation
    ''' since days alive must then be 30 or more and every percentage at least 3.
    ''' </summary>
    Public ReadOnly Property GetStatus() As Boolean
        Get
            If Not IsDate(m_BirthDate) Then Return False
            If Not IsDate(m_PredictionDate) Then Return False
            If m_BiorhythmDaysAlive < 1 Then Return False
            If m_BiorhythmMalePrediction < 1 Then Return False
            If m_BiorhythmMindPrediction < 1 Then Return False
            If m_BiorhythmIntuitionPrediction < 1 Then Return False
            If m_BiorhythmAveragePrediction < 1 Then Return False
            Return True

        End Get
    End Property

End Class


''' <summary>
''' Builds an ErrorReportUnit from an exception and writes it to disk with BinaryFormatter; message
''' boxes appear only when a debugger was attached when the object was created.
''' </summary>
Public Class ErrorReporting
    Private m_ExtraInfo() As String
    ''' <summary>
    ''' Any constructor that takes the SuppressIDEMessages argument sets this to False whatever
    ''' value is passed.
    ''' </summary>
    Private m_ShowIDEMessages As Boolean = System.Diagnostics.Debugger.IsAttached
    Private m_ErrorReport As New ErrorReportUnit

    Public Sub New(ByVal ExtraInfo() As String, ByVal SuppressIDEMessages As Boolean)
        m_ExtraInfo = ExtraInfo
        m_ShowIDEMessages = False
    End Sub
    Public Sub New(ByVal ExtraInfo() As String)
        m_ExtraInfo = ExtraInfo
    End Sub
    Public Sub New(ByVal SuppressIDEMessages As Boolean)
        m_ShowIDEMessages = False
    End Sub
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Replaces the stored extra lines before delegating to the two-argument overload.
    ''' </summary>
    Public Function CreateErrorReport(ByVal Ex As Exception, ByVal ExtraInfo() As String, ByVal FolderPath As String) As Boolean
        m_ExtraInfo = ExtraInfo
        CreateErrorReport(Ex, FolderPath)
    End Function
    Public Function CreateErrorReport(ByVal Ex As Exception, ByVal FolderPath As String) As Boolean
        ' Sets variables in error report object
        m_ErrorReport.ExtraInfo = m_ExtraInfo
        m_ErrorReport.MethodName = Ex.TargetSite.Name
        m_ErrorReport.ErrorMessage = Ex.Message
        m_ErrorReport.StackTrace = Ex.StackTrace.ToString

        ' Shown only under a debugger, so end users see nothing when a report is written.
        If m_ShowIDEMessages Then
            MsgBox("Something wonderful has happened!" & vbCrLf & vbCrLf & _
                   "Routine Name:" & m_ErrorReport.MethodName & vbCrLf & _
                   m_ErrorReport.ErrorMessage, vbOKOnly + vbCritical, "Whoops")
        End If

        ' Two reports in the same second share one path, and FileMode.Create keeps only the
        ' later one.
        Dim ErrorReportPath As String = FolderPath & "\" & _
                                        "Error Report " & _
                                        Now.ToString("ddMMyyyyHHmmss") & ".err"

        ' The directory part of the path is FolderPath itself, so a missing report folder is
        ' created before the file is opened.
        If Not Directory.Exists(Path.GetDirectoryName(ErrorReportPath)) Then
            Directory.CreateDirectory(Path.GetDirectoryName(ErrorReportPath))
        End If

        ' A failed write is reported only by message box under a debugger; otherwise it is silent.
        If Not SerialiseReport(m_ErrorReport, ErrorReportPath) Then
            If m_ShowIDEMessages Then MsgBox("Something wonderful has happened!" & vbCrLf & vbCrLf & _
                                             "Could not serialise error report.", vbOKOnly + vbCritical, "Whoops")
        End If

    End Function
    ''' <summary>
    ''' Returns the stored report, or Nothing when the file cannot be opened, holds a type other
    ''' than ErrorReportUnit or String(), or is unreadable.
    ''' </summary>
    Public Function DeserialiseReport(ByVal TargetPath As String) As ErrorReportUnit
        Dim Result As New ErrorReportUnit
        Try
            Using FileStream As New FileStream(TargetPath, FileMode.Open)
                Dim StreamContext As New System.Runtime.Serialization.StreamingContext(System.Runtime.Serialization.StreamingContextStates.File)
                Dim BinaryFormatter As New BinaryFormatter(Nothing, StreamContext)
                ' The binder limits what the file can create to the two types a report holds;
                ' anything else throws SerializationException and ends in the Nothing result.
                BinaryFormatter.Binder = New ErrorReportBinder
                ' TryCast gives Nothing, rather than throwing, when the root object is not an
                ' ErrorReportUnit.
                Result = TryCast(BinaryFormatter.Deserialize(FileStream), _
                                 ErrorReportUnit)
            End Using
        Catch ex As Exception When SendErrorMessage(ex)
        Catch ex As Exception
            Result = Nothing
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Overwrites any file at FilePath; True means the whole report was written, and any exception
    ''' yields False.
    ''' </summary>
    Private Function SerialiseReport(ByVal ErrorReport As ErrorReportUnit, ByVal FilePath As String) As Boolean
        Try
            Using FileStream As New FileStream(FilePath, FileMode.Create)
                Dim StreamContext As New System.Runtime.Serialization.StreamingContext(System.Runtime.Serialization.StreamingContextStates.File)
                Dim BinaryFormatter As New BinaryFormatter(Nothing, StreamContext)
                BinaryFormatter.Serialize(FileStream, ErrorReport)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' Only lets the types of an error report be read back from a file
    Private NotInheritable Class ErrorReportBinder
        Inherits SerializationBinder
        ''' <summary>
        ''' Matches on the full type name only; the assembly name is ignored.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            If typeName = GetType(ErrorReportUnit).FullName Then Return GetType(ErrorReportUnit)
            If typeName = GetType(String()).FullName Then Return GetType(String())
            Throw New SerializationException("Unexpected type in error report: " & typeName)
        End Function
    End Class
End Class

''' <summary>
''' Marked Serializable so BinaryFormatter writes all private fields, including the environment
''' values captured here.
''' </summary>
<System.Serializable()> _
Public Class ErrorReportUnit
    ' Predefined
    Private m_ExtraInfo() As String
    ''' <summary>
    ''' User, machine and OS details are taken when the object is constructed, not when the error is
    ''' reported.
    ''' </summary>
    Private m_UserName As String = Environment.UserName
    Private m_PCName As String = Environment.MachineName
    Private m_OSVersion As String = Environment.OSVersion.ToString

    ' Error Info
    Private m_MethodName As String = "Unknown"
    Private m_ErrorMessage As String = "Unknown"
    Private m_StackTrace As String = "Unknown"

    ' Properties

    Public WriteOnly Property ExtraInfo() As String()
        Set(ByVal value() As String)
            m_ExtraInfo = value
        End Set
    End Property

    ' Exception Properties
    Public Property MethodName() As String
        Get
            Return m_MethodName
        End Get
        Set(ByVal Value As String)
            m_MethodName = Value
        End Set
    End Property
    Public Property ErrorMessage() As String
        Get
            Return m_ErrorMessage
        End Get
        Set(ByVal Value As String)
            m_ErrorMessage = Value
        End Set
    End Property
    Public Property StackTrace() As String
        Get
            Return m_StackTrace
        End Get
        Set(ByVal Value As String)
            m_StackTrace = Value
        End Set
    End Property

End Class

Friend Module Globals

    ''' <summary>
    ''' Application-wide state shared by all forms; these fields are initialised when the module is
    ''' first used.
    ''' </summary>
    Friend MyHeaderDone As Boolean = False
    Friend MyMenses As Menses = Nothing
    Friend MyQueue As New Queue
    Friend MyLog As New Log
    ''' <summary>
    ''' Named mutex created with a request for initial ownership by the thread that first touches
    ''' this module.
    ''' </summary>
    Friend MyMutex As New Mutex(True, "CynodexLifeMonitor")
    Friend MyStatus As ApplicationStatus = ApplicationStatus.AllOK
    Friend MyCulture As String = "ENG"

    Friend MyColourTitle As Color = Color.Green
    Friend MyColourInformation As Color = Color.Purple
    Friend MyColourLink As Color = Color.Blue
    Friend MyColourBackground As Color = Color.White
    Friend MyBrushCalendarCurrent As New SolidBrush(Color.FromArgb(0, 0, 0))
    Friend MyBrushCalendarNonCurrent As New SolidBrush(Color.FromArgb(169, 169, 169))
    Friend MyBrushCalendarExtraData As New SolidBrush(Color.FromArgb(255, 200, 200))
    Friend MyBrushCalendarFertility As New SolidBrush(Color.FromArgb(200, 255, 200))
    Friend MyBrushCalendarBackground As New SolidBrush(MyColourBackground)
    Friend MyBrushCalendarTodayCurrent As New SolidBrush(MyColourLink)
    Friend MyBrushCalendarTodayNonCurrent As New SolidBrush(Color.LightBlue)

    Friend MyStandardFont As New Font("Tahoma", 8, FontStyle.Regular)
    Friend MyListFont As New Font("Courier New", 10, FontStyle.Bold)

    Friend MyCrashOut As Boolean = False

    ''' <summary>
    ''' AllOK and Starting share the value 0, so they cannot be told apart; negative values mark
    ''' update or error states, which CheckUnlockCode skips.
    ''' </summary>
    Public Enum ApplicationStatus
        DownloadUpdate = -3
        Updating = -2
        Errored = -1
        AllOK = 0
        Starting = 0
        TrialOver = 1
        Registered = 2
        BadUserData = 3
    End Enum
    ''' <summary>
    ''' Bit flags combined with Or; FullDate (0) selects the long day, month and year names in
    ''' UKDate.
    ''' </summary>
    Public Enum DisplayStyles
        FullDate = 0
        ShortDay = 1
        LongDay = 2
        ShortMonth = 4
        LongMonth = 8
        ShortYear = 16
        LongYear = 32
        NoDay = 64
        ''' <summary>
        ''' 20 is ShortMonth (4) plus ShortYear (16); adding NoDay (64) makes 84, giving abbreviated
        ''' month, two-digit year and no weekday.
        ''' </summary>
        VeryShortDate = 20 Or NoDay
        IncTime = 128
    End Enum

    Private Const WM_NCLBUTTONDOWN As Int32 = 161
    Private Const HTCAPTION As Int32 = 2
    Private Declare Function SendMessage Lib "User32" Alias "SendMessageA" (ByVal hWnd As Int32, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32
    Private Declare Sub ReleaseCapture Lib "User32" ()

    ''' <summary>
    ''' Releasing mouse capture and sending a non-client button-down with HTCAPTION lets Windows
    ''' move MainForm as if its title bar had been pressed; the form location is then stored in
    ''' settings.
    ''' </summary>
    Friend Sub Drag()
        ReleaseCapture()
        SendMessage(MainForm.Handle.ToInt32, WM_NCLBUTTONDOWN, HTCAPTION, 0)
        My.Settings.FormLocation = MainForm.Location
    End Sub

    ''' <summary>
    ''' Sets MyStatus to Registered only when every format check passes, both codes decode to dates
    ''' and their gap in seconds equals the value derived from the ID; any other outcome leaves the
    ''' status unchanged.
    ''' </summary>
    Friend Sub CheckUnlockCode()

        If MyStatus < 0 Then Exit Sub

        Dim ActualUnlock As Int64 = 0
        Dim UnlockValue As String = GetUnlock()
        Dim TodaysDate As Date
        Dim IDValue As String = GetID()
        Dim LicenceValue As String = GetLicence()

        ' Each registry value must match its Like pattern from settings before any decoding is
        ' tried.
        If Not UnlockValue Like My.Settings.LKorUCFormat Then Exit Sub
        If Not IDValue Like My.Settings.IDFormat Then Exit Sub
        If Not LicenceValue Like My.Settings.LKorUCFormat Then Exit Sub

        Dim VendorsDate As Date
        Try
            ' The licence key gives the earlier date and the unlock code the later one; MTrim
            ' throws ArgumentOutOfRangeException when decoded parts do not form a valid date.
            VendorsDate = MTrim(LicenceValue)
            TodaysDate = MTrim(UnlockValue)
        Catch ex As ArgumentOutOfRangeException
            ' A code that gives no date leaves the status as it is
            Exit Sub
        End Try

        If Not IsDate(VendorsDate) Then Exit Sub
        If Not IsDate(TodaysDate) Then Exit Sub

        Try
            ' Square root of the numeric ID, rounded to a whole number; an ID that is not numeric
            ' throws, leaving ActualUnlock at 0.
            ActualUnlock = CLng(Math.Sqrt(CDbl(GetID)))
        Catch ex As Exception When SendErrorMessage(ex)
        Finally
            ' Any result under 1000, including the 0 left by a failed conversion, is replaced by a
            ' fixed constant.
            If ActualUnlock < 1000 Then ActualUnlock = 75911062
            ' Rounded down to a multiple of 60 because both decoded dates have zero seconds, so
            ' their gap in seconds is always a multiple of 60; for example 1000000 becomes 999960.
            ActualUnlock = ActualUnlock - (ActualUnlock Mod 60)
        End Try

        Try

            Dim PreDiffDateTest As Double = DateDiff(DateInterval.Second, VendorsDate, TodaysDate)

            ' The match must be exact; a gap one minute off leaves the status unchanged.
            If DateDiff(DateInterval.Second, VendorsDate, TodaysDate) = ActualUnlock Then
                MyStatus = ApplicationStatus.Registered
            End If

        Catch ex As Exception When SendErrorMessage(ex)
        Catch pEx As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Event handler signature for network availability changes; the arguments are ignored and a
    ''' full recheck runs.
    ''' </summary>
    Friend Sub CheckNetwork(ByVal sender As Object, ByVal e As Devices.NetworkAvailableEventArgs)
        CheckNetworkStatus()
    End Sub

    ''' <summary>
    ''' Records in settings that the session is ending.
    ''' </summary>
    Friend Sub SystemShuttingDown(ByVal sender As Object, ByVal e As Microsoft.Win32.SessionEndingEventArgs)
        My.Settings.SystemShuttingDown = True
    End Sub
    ''' <summary>
    ''' Deletes each subfolder that has no files and no subfolders anywhere beneath it; folders that
    ''' cannot be deleted are skipped silently.
    ''' </summary>
    Friend Sub DeleteEmptyFolders(ByVal StartingFolder As String)
        Try
            If Not IO.Directory.Exists(StartingFolder) Then Exit Sub
            ' The list is taken once before any deletion, so a parent emptied only by removing its
            ' children in this pass is kept until a later call.
            Dim AllFolders() As String = IO.Directory.GetDirectories(StartingFolder, "*", SearchOption.AllDirectories)

            For FolderCount As Integer = 0 To UBound(AllFolders)
                Dim AllFolderFiles() As String = IO.Directory.GetFiles(AllFolders(FolderCount), "*", SearchOption.AllDirectories)
                Dim AllFolderSubs() As String = IO.Directory.GetDirectories(AllFolders(FolderCount), "*", SearchOption.AllDirectories)
                If AllFolderFiles.Length = 0 AndAlso AllFolderSubs.Length = 0 Then
                    Try
                        IO.Directory.Delete(AllFolders(FolderCount))
                    Catch ex As Exception When SendErrorMessage(ex)
                    Catch Ex1 As Exception
                        ' Ignore if cannot delete, assume in use
                    End Try
                End If
            Next

        Catch ex As Exception When SendErrorMessage(ex)
        Catch Ex1 As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Writes the results into settings LAN and WAN, logs them, updates the network icon tooltip
    ''' and shows the upgrade menu only when the internet is reachable.
    ''' </summary>
    Friend Sub CheckNetworkStatus()

        ' Checks for network condition
        MyLog.Add(" ")
        MyLog.Add("Starting network availability check ...")

        ' Checks computer has LAN, even of disconnected
        Try
            My.Settings.LAN = My.Computer.Network.IsAvailable
            MyLog.Add("Local area network " & IIf(My.Settings.LAN, "", "un").ToString & "available")

        Catch ex As Exception
            MyLog.Add("  Local area network status unknown due to error")
        End Try

        ' Checks computer has internet, even if disconnected
        Try
            ' Reset first so a skipped or failed ping leaves WAN False.
            My.Settings.WAN = False
            ' The ping, with a 1000 millisecond timeout, is tried only when a network is present.
            If My.Settings.LAN Then My.Settings.WAN = My.Computer.Network.Ping(My.Settings.PingHost, 1000)
            MyLog.Add("Internet " & IIf(My.Settings.WAN, "", "un").ToString & "available")

        Catch ex As Exception
            MyLog.Add("  Internet status unknown due to error")
        End Try

        ' Sets tooltiptext for network condition form
        Try
            MainForm.MainToolTips.SetToolTip(MainForm.picNetwork, _
                                   "Network " & _
                                   IIf(My.Settings.LAN, "", "not ").ToString & _
                                   "available" & vbCrLf & _
                                   "Internet " & _
                                   IIf(My.Settings.WAN, "", "not ").ToString & _
                                   "available")
        Catch ex As Exception
        End Try

        MyLog.Add("Ending network availability check")

        MainForm.mnuDownloadUpgrade.Visible = My.Settings.WAN
    End Sub
    ''' <summary>
    ''' Strings of length 0 or 1 are returned unchanged; longer ones are rebuilt from the last
    ''' character to the first.
    ''' </summary>
    Friend Function ReverseString(ByVal StringToReverse As String) As String
        If StringToReverse.Length > 1 Then
            Dim SB As New StringBuilder
            For i As Integer = (StringToReverse.Length - 1) To 0 Step -1
                SB.Append(StringToReverse.Chars(i))
            Next
            Return SB.ToString
        Else
            Return StringToReverse
        End If
    End Function
    ''' <summary>
    ''' Always returns False, so in a Catch When filter it writes a report and lets the exception
    ''' pass on to the next Catch or the caller.
    ''' </summary>
    Friend Function SendErrorMessage(ByVal ex As System.Exception) As Boolean

        ' The report carries the user name, email address and ID read from the registry, each with
        ' its default text when the value is missing.
        Dim EM As New ErrorReporting(New String() {"Cynodex Username: " & GetUser(), _
                                                   "Email address: " & GetEmail(), _
                                                   "Cynodex User ID: " & GetID()})

        EM.CreateErrorReport(ex, My.Settings.MyErrorFolder)

        Return False

    End Function
    Friend Sub SendErrMessage(ByVal ex As Exception)
        SendErrorMessage(ex)
    End Sub
    ''' <summary>
    ''' Decodes an eight-character code into a date: each adjacent pair of characters gives the
    ''' absolute difference of their positions in the character set, a character not in the set
    ''' counting as position 0, which yields seven numbers. Text of any other length returns the
    ''' current time.
    ''' </summary>
    Private Function MTrim(ByVal TrimText As String) As Date
        If TrimText.Length <> 8 Then Return Now

        Const MyCharSet As String = "9a467MZ1eWcbno3CVDvwLklmpTNxyARSHIKQ2Ghij8zJYOPEdtuUfgFXqrs5"
        Dim MyArray(7) As Int32

        For Idx As Integer = 1 To 7
            MyArray(Idx) = Math.Abs((InStr(MyCharSet, Mid(TrimText, Idx, 1)) - _
                                     InStr(MyCharSet, Mid$(TrimText, Idx + 1, 1))))
        Next

        ' Year is number 3 plus 2006, month is number 5, day is number 4 times ten plus number 2,
        ' hour is number 6, minute is number 7 times ten plus number 1, and seconds are zero; an
        ' out-of-range part makes the Date constructor throw ArgumentOutOfRangeException.
        Dim MyDate As New Date((MyArray(3) + 2006), MyArray(5), (MyArray(4) * 10 + MyArray(2)), _
                               MyArray(6), (MyArray(7) * 10 + MyArray(1)), 0)

        Return MyDate

    End Function
    ''' <summary>
    ''' Builds a custom format string from the style flags, with long names for any flag not set;
    ''' the backslashes make the ordinal suffix literal text after the day number.
    ''' </summary>
    Friend Function UKDate(ByVal WhichDate As DateTime, ByVal Style As DisplayStyles) As String
        Dim DayName As String = IIf((Style And DisplayStyles.ShortDay) = DisplayStyles.ShortDay, "ddd", "dddd").ToString
        Dim SpaceComma As String
        Dim MonthName As String = IIf((Style And DisplayStyles.ShortMonth) = DisplayStyles.ShortMonth, "MMM", "MMMM").ToString

        Dim YearName As String = IIf((Style And DisplayStyles.ShortYear) = DisplayStyles.ShortYear, " yy", " yyyy").ToString

        SpaceComma = IIf((Style And DisplayStyles.NoDay) = DisplayStyles.NoDay, "", ", ").ToString

        If (Style And DisplayStyles.NoDay) = DisplayStyles.NoDay Then DayName = ""

        Dim TimeName As String = IIf((Style And DisplayStyles.IncTime) = DisplayStyles.IncTime, " HH:mm:ss", "").ToString

        ' Days 1, 21 and 31 take "st", 2 and 22 "nd", 3 and 23 "rd", and all others, including 11
        ' to 13, "th"; with NoDay set there is no weekday and no leading comma.
        Select Case WhichDate.Day
            Case 1, 21, 31
                SpaceComma = SpaceComma & "d\s\t "
            Case 2, 22
                SpaceComma = SpaceComma & "d\n\d "
            Case 3, 23
                SpaceComma = SpaceComma & "d\r\d "
            Case Else
                SpaceComma = SpaceComma & "d\t\h "
        End Select

        Return WhichDate.ToString(DayName & _
                                  SpaceComma & _
                                  MonthName & _
                                  YearName & _
                                  TimeName)
    End Function
    ''' <summary>
    ''' Lists installed and latest known versions and the last update check; any error returns
    ''' "Unable to display" after a report is written.
    ''' </summary>
    Friend Function GetVersionToolTipText() As String

        Try

            Dim tempToolTipText As New StringBuilder

            With tempToolTipText

                .AppendLine("Cynodex version " & My.Application.Info.Version.ToString)
                .AppendLine("Latest version  " & My.Computer.Registry.GetValue( _
                                              "HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\Version", _
                                              "Latest", "Empty").ToString)
                .AppendLine()
                .AppendLine("Last check " & IIf(My.PersistantSettings.LastUpdate = Today, _
                                                "was today", _
                                                UKDate(My.PersistantSettings.LastUpdate, DisplayStyles.FullDate)).ToString)
                ' The prompt appears only when the internet is reachable and no check has run
                ' today.
                If (My.Settings.WAN) AndAlso (My.PersistantSettings.LastUpdate <> Today) Then
                    .AppendLine()
                    .AppendLine("Click to check now, see log for results")
                End If

            End With

            Return tempToolTipText.ToString

        Catch ex As Exception When SendErrorMessage(ex)
            Return "Unable to display"

        Catch ex As Exception
            Return "Unable to display"

        End Try

    End Function
    ''' <summary>
    ''' Days left in a 60-day trial counted from the creation date of the executable's folder, with
    ''' times dropped so only calendar days count: a folder made 10 days ago gives 50, and 75 days
    ''' ago gives 0 rather than -15.
    ''' </summary>
    Friend Function TrialDaysRemaining() As Int64

        Dim Di As New IO.DirectoryInfo(IO.Path.GetDirectoryName(Application.ExecutablePath))
        Dim CurrentDay As Date
        Dim InstallDay As Date
        Dim Remaining As Int64
        With Di.CreationTime
            InstallDay = New Date(.Year, Di.CreationTime.Month, Di.CreationTime.Day)
        End With
        With Now
            CurrentDay = New Date(.Year, .Month, .Day)
        End With
        Remaining = 60 - DateDiff(DateInterval.Day, InstallDay, CurrentDay)
        Return CLng(IIf(Remaining < 0, 0, Remaining))

    End Function
    ''' <summary>
    ''' Each getter returns its stated default when the registry value is missing.
    ''' </summary>
    Friend Function GetUser() As String
        Return My.Computer.Registry.GetValue( _
                "HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\User", _
                "Name", "No User Name").ToString
    End Function
    Friend Function GetEmail() As String
        Return My.Computer.Registry.GetValue( _
                "HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\User", _
                "EmailAddress", "No Email Address").ToString
    End Function
    Friend Function GetID() As String
        Return My.Computer.Registry.GetValue( _
                    "HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\Licence", _
                    "ID", "XXXXXXXXXXXXXXXX").ToString
    End Function
    Friend Function GetLicence() As String
        Return My.Computer.Registry.GetValue( _
                    "HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\Licence", _
                    "Key", "").ToString
    End Function
    Friend Function GetUnlock() As String
        Return My.Computer.Registry.GetValue( _
                    "HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\Licence", _
                    "Unlock", "").ToString
    End Function
    Friend Function GetDOB() As String
        Return My.Computer.Registry.GetValue( _
                    "HKEY_CURRENT_USER\Software\Contact Consultants\Cynodex\User", _
                    "DateOfBirth", "").ToString
    End Function
End Module
