''' <summary>
''' Keeps a date-sorted list of bleeding spans, each a first and last day, and derives cycle
''' averages, a text report, a 42-cell calendar grid and projected period and fertile days from it.
''' Every edit runs SaveChanges, which writes the count to PersistantSettings, recalculates the
''' cached averages and then binary-serialises Globals.MyMenses to the data file and its backup. The
''' bounds checks and Calculate read the count from PersistantSettings rather than from the list, so
''' that setting must be written before they run. OnDeserialization writes it again after loading.
''' Handled exceptions are passed out through ExceptionOccurred or Globals.SendErrorMessage and are
''' then swallowed.
''' </summary>
<Serializable()>
Public Class Menses
    Implements System.Runtime.Serialization.IDeserializationCallback

    ''' <summary>
    ''' Raised by LogException for every exception that the instance methods trap, before the empty
    ''' handler swallows it.
    ''' </summary>
    Public Shared Event ExceptionOccurred(ByVal ex As Exception)

    ''' <summary>
    ''' Kept sorted ascending by FirstBloodDay through SortByDate, so every index that callers pass
    ''' refers to this sorted order.
    ''' </summary>
    Private m_Periods As New List(Of PeriodUnit)
    ''' <summary>
    ''' The three averages and the extremes below are cached by Calculate and stay zero until at
    ''' least two periods exist.
    ''' </summary>
    Private m_AverageBleedDuration As Decimal = 0
    Private m_AverageDryDuration As Decimal = 0
    Private m_AveragePeriodCycle As Decimal = 0
    Private m_ShortestPeriod As Long = 0
    Private m_LongestPeriod As Long = 0

    ''' <summary>
    ''' Set by the constructor, but SerialiseMe replaces it with My.Settings.MyDataFile before every
    ''' write.
    ''' </summary>
    Private m_FilePath As String = Nothing

    ''' <summary>
    ''' The count comes from the persisted setting, not from m_Periods, so it only matches the list
    ''' once SaveChanges or StorePeriodNumbers has run.
    ''' </summary>
    Public Shared Function PeriodsRecorded() As Integer
        Return My.PersistantSettings.PeriodsRecorded
    End Function

    Public Enum PeriodQueryTopics As Integer
        PeriodTooShort = 0
        PeriodTooLong = 1
        PeriodMissing = 2
    End Enum

    Public Structure PeriodQuery
        Public PeriodNumber As Integer
        Public QueryTopic As PeriodQueryTopics
    End Structure

    ''' <summary>
    ''' Replaces Globals.MyMenses with the instance loaded from TargetPath. If SendErrorMessage
    ''' returns False, the second handler clears MyMenses; if it returns True, the existing instance
    ''' is left as it was.
    ''' </summary>
    Public Shared Sub DeserialiseMe(ByVal TargetPath As String)

        Try
            Using FS As New System.IO.FileStream(TargetPath, IO.FileMode.Open)

                ' See: http://support.microsoft.com/kb/320189 
                ' As per above knowlege base article: StreamingContextStates.Persitance should be CrossProcess
                Dim context As New Runtime.Serialization.StreamingContext(Runtime.Serialization.StreamingContextStates.File)

                Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter(Nothing, context)
                ' TryCast yields Nothing rather than throwing when the stream holds some other
                ' type.
                Globals.MyMenses = TryCast(formatter.Deserialize(FS), Menses)

            End Using

        Catch ex As Exception When Globals.SendErrorMessage(ex)
        Catch ex As Exception
            Globals.MyMenses = Nothing
        End Try
    End Sub

    Public Sub New(ByVal FilePath As String)
        m_FilePath = FilePath
    End Sub

#Region "Edit My Period List"

    ''' <summary>
    ''' Each call saves and re-serialises the whole list, so a bulk import writes the file once per
    ''' period.
    ''' </summary>
    Public Sub AddPeriod(ByVal StartBlood As Date, ByVal EndBlood As Date)

        Dim NewPeriod As New PeriodUnit(StartBlood, EndBlood)

        Try
            m_Periods.Add(NewPeriod)
            m_Periods.Sort(AddressOf SortByDate)
            SaveChanges()

        Catch ex As Exception When LogException(ex)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Re-sorting after the edit can move the period, so WhichPeriod may point to a different span
    ''' afterwards.
    ''' </summary>
    Public Sub EditPeriod(ByVal WhichPeriod As Integer, ByVal StartBlood As Date, ByVal EndBlood As Date)
        Try
            If (PeriodsRecorded() < 1) Then Return
            ' Or evaluates both sides, which is harmless here because both are plain comparisons.
            If ((WhichPeriod < 0) Or (WhichPeriod >= Menses.PeriodsRecorded)) Then Return

            m_Periods(WhichPeriod).FirstBloodDay = StartBlood
            m_Periods(WhichPeriod).LastBloodDay = EndBlood
            m_Periods.Sort(AddressOf SortByDate)
            SaveChanges()

        Catch ex As Exception When LogException(ex)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub DeletePeriod(ByVal WhichPeriod As Integer)
        Try
            If (PeriodsRecorded() < 1) Then Return
            If ((WhichPeriod < 0) Or (WhichPeriod >= Menses.PeriodsRecorded)) Then Return

            m_Periods.RemoveAt(WhichPeriod)
            SaveChanges()

        Catch ex As Exception When LogException(ex)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Imports a fixed-width text file of one period per line, then moves the file into the backup
    ''' folder as MyMenses.dat. A read failure or a failed delete of an older copy aborts the
    ''' import, but a failed move still lets the lines load from the array already read.
    ''' </summary>
    Public Sub AddOldData(ByVal OldDataFile As String)
        Dim tLine() As String = Nothing
        Dim NewLoc As String = My.Settings.MyBackUpFolder & "\MyMenses.dat"

        Try
            tLine = IO.File.ReadAllLines(OldDataFile)
        Catch ex As Exception When LogException(ex)
        Catch ex As Exception
            Exit Sub
        End Try

        Try
            If IO.File.Exists(NewLoc) Then FileSystem.Kill(NewLoc)
        Catch ex As Exception When LogException(ex)
        Catch ex As Exception
            Exit Sub
        End Try

        Try
            IO.File.Move(OldDataFile, NewLoc)
        Catch ex As Exception When LogException(ex)
        Catch ex As Exception
        End Try

        Dim MyBloodEnd As Date
        Dim X As Integer
        Dim MyBloodStart As Date
        ' Each line has its own Try, so a bad line is skipped and the rest still load.
        For X = 0 To UBound(tLine)
            Try
                ' Each line is parsed as two yyyyMMdd blocks: characters 1–8 are the first blood
                ' day and 9–16 the last. A short or non-numeric line throws and is skipped.
                MyBloodStart = New Date(CInt(Mid(tLine(X), 1, 4)), CInt(Mid(tLine(X), 5, 2)), CInt(Mid(tLine(X), 7, 2)))
                MyBloodEnd = New Date(CInt(Mid(tLine(X), 9, 4)), CInt(Mid(tLine(X), 13, 2)), CInt(Mid(tLine(X), 15, 2)))
                AddPeriod(MyBloodStart, MyBloodEnd)
            Catch ex As Exception When LogException(ex)
            Catch ex As Exception
            End Try
        Next X
    End Sub

#End Region

#Region "Get Calendar Data"

    ''' <summary>
    ''' Returns one "first - last" string per period in sorted order, formatted by UKDate, or
    ''' Nothing when the list is empty.
    ''' </summary>
    Public Function GetPeriodList() As String()
        If ((m_Periods.Count = 0) Or (m_Periods Is Nothing)) Then Return Nothing

        Dim X As Integer
        Dim mResult(m_Periods.Count - 1) As String
        Try
            For X = 1 To m_Periods.Count
                mResult(X - 1) = UKDate(m_Periods(X - 1).FirstBloodDay) & " - " & UKDate(m_Periods(X - 1).LastBloodDay)
            Next X

        Catch ex As Exception When LogException(ex)
        Catch ex As Exception
            Return Nothing
        End Try

        Return mResult
    End Function

    ''' <summary>
    ''' Lists every day from first to last inclusive. Because the loop tests at the end, a span
    ''' whose last day precedes its first still yields the first day alone.
    ''' </summary>
    Public Function GetPeriodDateArray(ByVal WhichPeriod As Integer) As List(Of Date)
        If ((WhichPeriod < 0) Or (WhichPeriod >= Menses.PeriodsRecorded)) Then Return Nothing

        Dim MyStart As Date = m_Periods(WhichPeriod).FirstBloodDay
        Dim MyEnd As Date = m_Periods(WhichPeriod).LastBloodDay

        Dim mResult As New List(Of Date)
        Do
            mResult.Add(MyStart)
            MyStart = DateAdd(DateInterval.Day, 1, MyStart)
        Loop Until (MyStart > MyEnd)

        If Not (mResult Is Nothing) Then mResult.Sort()
        Return mResult
    End Function

    ''' <summary>
    ''' Builds a six-week, Monday-first grid of 42 strings "dd/MM/yyyy" plus two flag characters.
    ''' Character 11 is H, C or F for the previous, current or following month, or T for today;
    ''' character 12 is N, or Y when the chosen ExtraData list contains that day.
    ''' </summary>
    Public Function GetCalendarData(ByVal StartDate As Date, ByVal ExtraData As PredictionTypes) As String()
        Dim mResult(41) As String
        Dim X, Z As Integer
        Dim MyDate As New Date(StartDate.Year, StartDate.Month, 1)
        Dim PostDate As Date = MyDate

        ' DayOfWeek gives Sunday as 0, so it is remapped to 7 to make Monday 1 and Sunday 7. After
        ' the decrement, DayD is the number of leading cells from the previous month.
        Dim DayD As Integer = PostDate.DayOfWeek
        If DayD = 0 Then DayD = 7
        ' For General, a month starting Monday to Thursday gets an extra leading week. A month
        ' starting on a Wednesday then gets 3+7−1 = 9 leading cells instead of 2. The worst case
        ' of 10 leading cells plus a 31-day month ends exactly at cell 41.
        If ((ExtraData = PredictionTypes.General) AndAlso (DayD < 5)) Then DayD += 7
        DayD -= 1

        ' Walks backwards from the 1st, so PostDate ends as the date in cell 0. Everything below
        ' treats that date as the grid origin.
        For X = DayD - 1 To 0 Step -1
            PostDate = DateAdd(DateInterval.Day, -1, PostDate)
            mResult(X) = PostDate.ToString("dd/MM/yyyy\H\N")
        Next X

        Do
            mResult(DayD) = MyDate.ToString("dd/MM/yyyy\C\N")
            DayD += 1
            MyDate = DateAdd(DateInterval.Day, 1, MyDate)
        Loop Until (MyDate.Day = 1)

        ' Fills the rest of the grid with days of the following month, which starts at the 1st
        ' left by the loop above.
        For X = DayD To 41
            mResult(X) = MyDate.ToString("dd/MM/yyyy\F\N")
            MyDate = DateAdd(DateInterval.Day, 1, MyDate)
        Next X

        Dim DatesReturn() As Date = Nothing
        Select Case ExtraData
            ' Each source covers the 42 days from the grid origin, so cell Z matches PostDate plus
            ' Z days.
            Case PredictionTypes.General : DatesReturn = GetBloodDates(PostDate)
            Case PredictionTypes.Periods : DatesReturn = GetPeriodPredictionDates(PostDate)
            Case PredictionTypes.Fertility : DatesReturn = GetFertilityPredictionDates(PostDate)
        End Select

        Dim CheckDate As Date
        If Not (DatesReturn Is Nothing) Then
            CheckDate = PostDate
            If (DatesReturn.Length > 0) Then
                Z = 0
                Do
                    For X = 0 To UBound(DatesReturn)
                        If (CheckDate = DatesReturn(X)) Then
                            Mid(mResult(Z), 12, 1) = "Y"
                            Exit For
                        End If
                    Next X
                    CheckDate = DateAdd(DateInterval.Day, 1, CheckDate)
                    Z += 1
                Loop Until (Z > 41)
            End If
        End If

        ' Today is only flagged when the requested month is the current one. The search then walks
        ' forward from cell 0 until it finds today's cell.
        If ((Today.Year = StartDate.Year) AndAlso (Today.Month = StartDate.Month)) Then
            Z = 0
            Do
                If (PostDate = Today) Then
                    Mid(mResult(Z), 11, 1) = "T"
                    Exit Do
                End If
                PostDate = DateAdd(DateInterval.Day, 1, PostDate)
                Z += 1
            Loop Until (Z > 41)
        End If

        Return mResult
    End Function

#End Region

#Region "Get Reports Data"

    ''' <summary>
    ''' Produces one pipe-separated entry per consecutive pair of periods, so the latest period has
    ''' no entry, and fewer than two recorded periods gives Nothing.
    ''' </summary>
    Public Function GetPeriodsReport() As Queue
        If (PeriodsRecorded() < 2) Then Return Nothing
        Dim MyReportsData As New Queue
        Dim D As New AddAnS

        Dim X, MyBloodDays, MyDryDays As Integer
        Try
            For X = 1 To PeriodsRecorded() - 1
                MyBloodDays = DateDiff(DateInterval.Day, m_Periods(X - 1).FirstBloodDay, m_Periods(X - 1).LastBloodDay) + 1
                ' This is the full cycle length, from one first day to the next. For a bleed on
                ' days 1–5 and the next first day on day 29: blood is 5, this is DateDiff(1, 28)+1
                ' = 28, and dry is 28−5 = 23, covering days 6 to 28.
                MyDryDays = DateDiff(DateInterval.Day, m_Periods(X - 1).FirstBloodDay, DateAdd(DateInterval.Day, -1, m_Periods(X).FirstBloodDay)) + 1
                MyReportsData.Enqueue("Blood (" & MyBloodDays.ToString & " day" & D.AddS(MyBloodDays) & ") - " & UKDate(m_Periods(X - 1).FirstBloodDay) & " to " & UKDate(m_Periods(X - 1).LastBloodDay) & _
                                      "|Dry (" & (MyDryDays - MyBloodDays).ToString & " day" & D.AddS(MyDryDays - MyBloodDays) & ") - " & UKDate(DateAdd(DateInterval.Day, MyBloodDays, m_Periods(X - 1).FirstBloodDay)) & " to " & UKDate(DateAdd(DateInterval.Day, MyDryDays - MyBloodDays, m_Periods(X - 1).LastBloodDay)) & _
                                      "|Cycle (" & MyDryDays.ToString & " day" & D.AddS(MyDryDays) & ")")
            Next X

        Catch ex As Exception When Globals.SendErrorMessage(ex)
        Catch ex As Exception
            Return Nothing
        End Try

        Return MyReportsData
    End Function

#End Region

#Region "Serialise Me..."

    ''' <summary>
    ''' Writes Globals.MyMenses rather than Me to the settings data file. It returns False on a
    ''' general failure and nothing, which is False, after the filtered or directory-not-found
    ''' handlers.
    ''' </summary>
    Public Function SerialiseMe() As Boolean
        Dim Saved As Boolean = False
        Try
            m_FilePath = My.Settings.MyDataFile

            Using FS As New System.IO.FileStream(m_FilePath, IO.FileMode.Create)
                ' See: http://support.microsoft.com/kb/320189 
                ' As per above knowlege base article: StreamingContextStates.Persitance should be CrossProcess
                Dim context As New Runtime.Serialization.StreamingContext(Runtime.Serialization.StreamingContextStates.File)

                Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter(Nothing, context)
                formatter.Serialize(FS, Globals.MyMenses)
            End Using

            Saved = True
            Return True

        Catch ex As Exception When Globals.SendErrorMessage(ex)
        Catch ex As IO.DirectoryNotFoundException
        Catch ex As Exception
            Return False
        Finally
            ' Update the backup file NOW, from a data file written in full only: after a failed
            ' write the backup keeps the last good one
            If Saved Then
                If IO.File.Exists(My.Settings.MyBackUpDataFile) Then
                    FileSystem.Kill(My.Settings.MyBackUpDataFile)
                    ' Pauses for one second after deleting the old backup before copying the new
                    ' one in its place.
                    Threading.Thread.Sleep(1000)
                End If
                IO.File.Copy(My.Settings.MyDataFile, My.Settings.MyBackUpDataFile)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Re-syncs the persisted count that PeriodsRecorded and all bounds checks depend on.
    ''' </summary>
    Public Sub StorePeriodNumbers()
        My.PersistantSettings.PeriodsRecorded = m_Periods.Count
        My.PersistantSettings.Save()
    End Sub

    ''' <summary>
    ''' Averages over the count−1 consecutive pairs; the latest period's bleed is not counted. With
    ''' fewer than two periods every statistic is reset to zero.
    ''' </summary>
    Public Sub Calculate()
        If (Menses.PeriodsRecorded < 2) Then
            m_AverageBleedDuration = 0
            m_AverageDryDuration = 0
            m_AveragePeriodCycle = 0
            m_LongestPeriod = 0
            m_ShortestPeriod = 0
            Return
        End If

        Dim TotalBloodDays As Long = 0
        Dim TotalDryDays As Long = 0
        Dim TotalPeriodDays As Long = 0

        Dim X As Integer

        Dim Bleed As Long
        Dim Dry As Long
        Dim Total As Long

        Dim MyBloodStart As Date

        Dim NumPeriods As Integer = Menses.PeriodsRecorded

        If (NumPeriods > 0) Then NumPeriods -= 1

        For X = 1 To NumPeriods
            MyBloodStart = m_Periods(X).FirstBloodDay
            With (m_Periods(X - 1))
                Bleed = DateDiff(DateInterval.Day, .FirstBloodDay, .LastBloodDay) + 1
                ' Dry counts the days strictly between one span's last day and the next first day,
                ' so Bleed+Dry equals the gap between first days. With 1–5 and 29, Bleed is 5, Dry
                ' is 24−1 = 23 and Total is 28.
                Dry = DateDiff(DateInterval.Day, .LastBloodDay, MyBloodStart) - 1
            End With
            Total = Bleed + Dry

            ' The first pair seeds both extremes, so the zero left over from earlier runs never
            ' counts as a shortest cycle.
            If ((X = 1) OrElse (Total > m_LongestPeriod)) Then m_LongestPeriod = Total
            If ((X = 1) OrElse (Total < m_ShortestPeriod)) Then m_ShortestPeriod = Total

            TotalBloodDays += Bleed
            TotalDryDays += Dry
            TotalPeriodDays += Total
        Next X

        m_AverageBleedDuration = CDec(TotalBloodDays / NumPeriods)
        m_AverageDryDuration = CDec(TotalDryDays / NumPeriods)
        m_AveragePeriodCycle = CDec(TotalPeriodDays / NumPeriods)

        StorePeriodNumbers()
    End Sub

    ''' <summary>
    ''' Order matters: the count must be stored before Calculate, because Calculate reads
    ''' PeriodsRecorded, and the averages must be fresh before they are serialised.
    ''' </summary>
    Private Sub SaveChanges()
        My.PersistantSettings.PeriodsRecorded = m_Periods.Count
        My.PersistantSettings.Save()
        Calculate()
        SerialiseMe()
    End Sub

    ''' <summary>
    ''' Runs after BinaryFormatter rebuilds the object, so the persisted count matches the loaded
    ''' list.
    ''' </summary>
    Private Sub OnDeserialization(ByVal sender As Object) Implements Runtime.Serialization.IDeserializationCallback.OnDeserialization
        StorePeriodNumbers()
    End Sub

#End Region

#Region "Fertility Data Prediction..."

    ''' <summary>
    ''' Returns the recorded blood days that fall between StartDate and 42 days later inclusive,
    ''' skipping periods that lie wholly outside that window.
    ''' </summary>
    Private Function GetBloodDates(ByVal StartDate As Date) As Date()
        Dim TargetDate As Date = DateAdd(DateInterval.Day, 42, StartDate)
        Dim PredictionList As New List(Of Date)

        Try
            Dim X, Y As Integer
            Dim ListToAdd As List(Of Date)
            For X = 1 To m_Periods.Count
                If (m_Periods(X - 1).LastBloodDay < StartDate) Then Continue For
                If (m_Periods(X - 1).FirstBloodDay > TargetDate) Then Continue For

                ListToAdd = GetPeriodDateArray(X - 1)
                If (ListToAdd.Count = 0) Then Continue For
                For Y = 1 To ListToAdd.Count
                    If (ListToAdd(Y - 1) < StartDate) Then Continue For
                    If (ListToAdd(Y - 1) > TargetDate) Then Continue For
                    PredictionList.Add(ListToAdd(Y - 1))
                Next Y
            Next X
        Catch ex As Exception When LogException(ex)
        Catch ex As Exception
        End Try

        Return PredictionList.ToArray
    End Function

    ''' <summary>
    ''' Projects whole bleeds forward from the latest first day in multiples of AveragePeriodCycle.
    ''' Each start is recomputed from LastPeriod plus the accumulated decimal offset, so a
    ''' fractional average is not rounded again at each step.
    ''' </summary>
    Private Function GetPeriodPredictionDates(ByVal StartDate As Date) As Date()
        If (AverageDryDuration <= 0) Then Return Nothing

        Dim EndDate As Date = DateAdd(DateInterval.Day, 42, StartDate)
        Dim LastPeriod As Date = LastPeriodStart
        Dim NumOfPeriodDays As Integer
        Dim TotalDaysToAdd As Decimal
        Dim StartPeriodDays As Date
        Dim PredictionList As List(Of Date)

        Dim X As Integer
        Dim DateToCheck As Date

        TotalDaysToAdd = AveragePeriodCycle
        StartPeriodDays = DateAdd(DateInterval.Day, TotalDaysToAdd, LastPeriod)
        If (StartPeriodDays > EndDate) Then Return Nothing

        PredictionList = New List(Of Date)
        ' The projected bleed length is the average bleed rounded to whole days.
        NumOfPeriodDays = CInt(Math.Round(AverageBleedDuration))

        ' When the latest period began this month, its real blood days in the window are shown as
        ' well as the projections.
        If ((Now.Year = LastPeriod.Year) AndAlso (Now.Month = LastPeriod.Month)) Then
            Dim TempDates() As Date = Me.GetBloodDates(StartDate)
            If ((Not (TempDates Is Nothing)) AndAlso (TempDates.Length > 0)) Then
                For X = 0 To UBound(TempDates)
                    PredictionList.Add(TempDates(X))
                Next
            End If
        End If

        ' Skips projected cycles until the projected bleed's last day reaches the window start.
        Do Until (DateAdd(DateInterval.Day, NumOfPeriodDays - 1, StartPeriodDays) >= StartDate)
            TotalDaysToAdd += AveragePeriodCycle
            StartPeriodDays = DateAdd(DateInterval.Day, TotalDaysToAdd, LastPeriod)
        Loop

        Do
            For X = 0 To (NumOfPeriodDays - 1)
                DateToCheck = DateAdd(DateInterval.Day, X, StartPeriodDays)
                If (DateToCheck <= EndDate) Then PredictionList.Add(DateToCheck)
            Next X
            TotalDaysToAdd += AveragePeriodCycle
            StartPeriodDays = DateAdd(DateInterval.Day, TotalDaysToAdd, LastPeriod)
        Loop Until (StartPeriodDays > EndDate)

        Return PredictionList.ToArray
    End Function

    ''' <summary>
    ''' Marks two consecutive days per projected cycle, anchored on the latest last blood day at an
    ''' offset of AverageDryDuration − 15. Because Bleed+Dry per pair equals the cycle, the step of
    ''' the two averages equals the average cycle. With bleed 5 and dry 23, this marks last day +8
    ''' and +9, then every 28 days.
    ''' </summary>
    Private Function GetFertilityPredictionDates(ByVal StartDate As Date) As Date()
        If ((AverageBleedDuration + AverageDryDuration) <= 0) Then Return Nothing

        Dim EndDate As Date = DateAdd(DateInterval.Day, 42, StartDate)
        Dim LastPeriod As Date = LastPeriodEnd

        Dim TotalDaysToAdd As Decimal
        Dim PredictionList As New List(Of Date)

        Dim DateToCheck As Date

        TotalDaysToAdd = AverageDryDuration - 15

        ' Advances whole cycles until the second marked day of a cycle is on or after StartDate.
        Do While (DateAdd(DateInterval.Day, TotalDaysToAdd + 1, LastPeriod) < StartDate)
            TotalDaysToAdd += AverageBleedDuration
            TotalDaysToAdd += AverageDryDuration
        Loop

        Do
            DateToCheck = DateAdd(DateInterval.Day, TotalDaysToAdd, LastPeriod)
            If (DateToCheck <= EndDate) Then PredictionList.Add(DateToCheck)
            DateToCheck = DateAdd(DateInterval.Day, TotalDaysToAdd + 1, LastPeriod)
            If (DateToCheck <= EndDate) Then PredictionList.Add(DateToCheck)
            TotalDaysToAdd += AverageBleedDuration
            TotalDaysToAdd += AverageDryDuration
        Loop Until (DateAdd(DateInterval.Day, TotalDaysToAdd, LastPeriod) > EndDate)

        Return PredictionList.ToArray
    End Function

#End Region

#Region "General Picker"
    ''' <summary>
    ''' Formats a day with its English ordinal suffix, so day 22 gives "22nd " then the abbreviated
    ''' month name and the year.
    ''' </summary>
    Public Function UKDate(ByVal WhichDate As Date) As String
        Dim Result As String = WhichDate.Day

        Select Case WhichDate.Day
            Case 1, 21, 31 : Result &= "st "
            Case 2, 22 : Result &= "nd "
            Case 3, 23 : Result &= "rd "
            Case Else : Result &= "th "
        End Select

        Return Result & MonthName(WhichDate.Month, True) & " " & WhichDate.Year.ToString
    End Function

    ''' <summary>
    ''' Comparison for List.Sort; periods with the same first day compare equal, and their relative
    ''' order is not fixed.
    ''' </summary>
    Private Function SortByDate(ByVal x As PeriodUnit, ByVal y As PeriodUnit) As Integer
        If (x.FirstBloodDay < y.FirstBloodDay) Then Return -1
        If (x.FirstBloodDay > y.FirstBloodDay) Then Return 1
        Return 0
    End Function

    ''' <summary>
    ''' Used as an exception filter: it raises the event and returns False, so the filter never
    ''' handles the exception and the following general Catch swallows it.
    ''' </summary>
    Private Function LogException(ByVal ex As Exception) As Boolean
        RaiseEvent ExceptionOccurred(ex)
        Return False
    End Function

#End Region

#Region "Properties"

    Public ReadOnly Property AverageBleedDuration As Decimal
        Get
            Return m_AverageBleedDuration
        End Get
    End Property

    Public ReadOnly Property AverageDryDuration As Decimal
        Get
            Return m_AverageDryDuration
        End Get
    End Property

    Public ReadOnly Property AveragePeriodCycle As Decimal
        Get
            Return m_AveragePeriodCycle
        End Get
    End Property

    Public ReadOnly Property ShortestPeriod As Long
        Get
            Return m_ShortestPeriod
        End Get
    End Property

    Public ReadOnly Property LongestPeriod As Long
        Get
            Return m_LongestPeriod
        End Get
    End Property

    ''' <summary>
    ''' Relies on the sort, so the last element is the latest-starting period. An empty list gives
    ''' the default Date.
    ''' </summary>
    Public ReadOnly Property LastPeriodEnd As Date
        Get
            If ((m_Periods.Count < 1) OrElse (m_Periods Is Nothing)) Then Return Nothing
            Return m_Periods(m_Periods.Count - 1).LastBloodDay
        End Get
    End Property

    ''' <summary>
    ''' Also returns the default Date when no periods exist, and the prediction methods then project
    ''' from that date.
    ''' </summary>
    Public ReadOnly Property LastPeriodStart As Date
        Get
            If ((m_Periods.Count < 1) OrElse (m_Periods Is Nothing)) Then Return Nothing
            Return m_Periods(m_Periods.Count - 1).FirstBloodDay
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Chooses which date list GetCalendarData uses to set the Y flag; None leaves every cell as N.
    ''' </summary>
    Public Enum PredictionTypes As Integer
        None = 0
        General = 1
        Periods = 2
        Fertility = 3
    End Enum
End Class
