Namespace My

    ''' <summary>
    ''' The data files and folders live in Personal\Cynodex, the folder the updater logs to, so
    ''' they follow the user rather than a fixed path.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings

        Public ReadOnly Property MyDataFolder() As String
            Get
                Return Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\Cynodex"
            End Get
        End Property
        Public ReadOnly Property MyDataFile() As String
            Get
                Return MyDataFolder & "\MyPeriods.dat"
            End Get
        End Property
        Public ReadOnly Property MyBackUpFolder() As String
            Get
                Return MyDataFolder & "\Backup"
            End Get
        End Property
        Public ReadOnly Property MyBackUpDataFile() As String
            Get
                Return MyBackUpFolder & "\MyPeriods.bak"
            End Get
        End Property
        Public ReadOnly Property MyErrorFolder() As String
            Get
                Return MyDataFolder & "\Errors"
            End Get
        End Property

    End Class

End Namespace
