''' <summary>
''' Holds one period's bleeding start and end dates; both dry-day dates start as Date's default
''' value, which Nothing assigns.
''' </summary>
<Serializable()> _
Public Class PeriodUnit
    Public FirstBloodDay As Date
    Public LastBloodDay As Date
    Public FirstDryDay As Date
    Public LastDryDay As Date

    Public Sub New(ByVal FirstBloodDate As Date, ByVal LastBloodDate As Date)
        FirstBloodDay = FirstBloodDate
        LastBloodDay = LastBloodDate
        FirstDryDay = Nothing
        LastDryDay = Nothing
    End Sub
End Class
