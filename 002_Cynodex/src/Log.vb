Imports System.IO

''' <summary>
''' One text file a day in Personal\Cynodex\Logs, named yyyyMMdd.log so that the names sort by
''' date. Lists and indexes run oldest first, so the last entry is today's log.
''' </summary>
Public Class Log

#Region "Enums"
    Public Enum ListTypes
        UKDateFormat
    End Enum
#End Region

#Region "Members"
    Private m_LogFolder As String = My.Settings.MyDataFolder & "\Logs"
    Private m_Lock As New Object
#End Region

#Region "Methods"
    ''' <summary>
    ''' Appends a time-stamped line to today's log. The first line of a day trims the older logs
    ''' to My.PersistantSettings.LogsToKeep. Never throws; a line that cannot be written is lost.
    ''' </summary>
    Public Sub Add(ByVal LogText As String)
        SyncLock m_Lock
            Try
                If Not Directory.Exists(m_LogFolder) Then Directory.CreateDirectory(m_LogFolder)
                Dim NewDay As Boolean = Not File.Exists(TodaysLog)
                Using writer As StreamWriter = File.AppendText(TodaysLog)
                    writer.WriteLine(Now.ToString("HH:mm:ss  ") & LogText)
                End Using
                If NewDay Then TrimLogs()
            Catch ex As Exception
            End Try
        End SyncLock
    End Sub

    Public Function GetLogList(ByVal ListType As ListTypes) As String()
        Dim LogFiles() As String = GetLogFiles()
        Dim Result(LogFiles.Length - 1) As String
        For Idx As Integer = 0 To UBound(LogFiles)
            Result(Idx) = Date.ParseExact(Path.GetFileNameWithoutExtension(LogFiles(Idx)), "yyyyMMdd", Nothing).ToString("dd/MM/yyyy")
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Returns the lines of the log at Index in GetLogList's order, or Nothing.
    ''' </summary>
    Public Function GetLog(ByVal Index As Integer) As String()
        SyncLock m_Lock
            Try
                Return File.ReadAllLines(GetLogFiles()(Index))
            Catch ex As Exception
                Return Nothing
            End Try
        End SyncLock
    End Function

    Public Function DeleteLog(ByVal Index As Integer) As Boolean
        SyncLock m_Lock
            Try
                Dim LogFile As String = GetLogFiles()(Index)
                File.Delete(LogFile)
                Return Not File.Exists(LogFile)
            Catch ex As Exception
                Return False
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Empties the log instead of deleting it, for today's log, which is still in use.
    ''' </summary>
    Public Function EraseLog(ByVal Index As Integer) As Boolean
        SyncLock m_Lock
            Try
                File.WriteAllText(GetLogFiles()(Index), String.Empty)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End SyncLock
    End Function
#End Region

#Region "Helpers"
    Private ReadOnly Property TodaysLog() As String
        Get
            Return m_LogFolder & "\" & Today.ToString("yyyyMMdd") & ".log"
        End Get
    End Property

    Private Function GetLogFiles() As String()
        If Not Directory.Exists(m_LogFolder) Then Return New String() {}
        Dim LogFiles() As String = Directory.GetFiles(m_LogFolder, "????????.log")
        Array.Sort(LogFiles)
        Return LogFiles
    End Function

    ''' <summary>
    ''' A negative LogsToKeep keeps every log. Otherwise only the newest LogsToKeep logs stay,
    ''' and today's log always stays.
    ''' </summary>
    Private Sub TrimLogs()
        If My.PersistantSettings.LogsToKeep < 0 Then Exit Sub
        Dim LogFiles() As String = GetLogFiles()
        For Idx As Integer = 0 To LogFiles.Length - 1 - Math.Max(My.PersistantSettings.LogsToKeep, 1)
            File.Delete(LogFiles(Idx))
        Next
    End Sub
#End Region

End Class
