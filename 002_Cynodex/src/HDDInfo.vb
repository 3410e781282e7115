''' <summary>
''' Reads a drive's volume serial number through the Win32 GetVolumeInformationA call and gives it
''' back as decimal text. Both routines first reduce the drive argument to one letter, falling back
''' to C when it is not a letter, then query the root path "X:\". HDDDriveSerialNumber hands the
''' number back through a ByRef string. GetDriveSerial returns it cut to a length the caller
''' chooses.
''' </summary>
Module HDDInfo
    Private Declare Function GetVolumeInformation Lib "kernel32" _
       Alias "GetVolumeInformationA" _
         (ByVal lpRootPathName As String, _
          ByVal pVolumeNameBuffer As String, _
          ByVal nVolumeNameSize As Integer, _
          ByRef lpVolumeSerialNumber As Integer, _
          ByRef lpMaximumComponentLength As Integer, _
          ByRef lpFileSystemFlags As Integer, _
          ByVal lpFileSystemNameBuffer As String, _
          ByVal nFileSystemNameSize As Integer) As Integer

    Private Const MAX_FILENAME_LEN As Integer = 256

    Public Sub HDDDriveSerialNumber(ByVal Drive As String, ByRef Result As String)
        Dim filenamebuff As String = Space(MAX_FILENAME_LEN)
        ' A longer argument such as "d:\" is reduced to its first character and uppercased, giving
        ' "D".
        If Drive.Length > 1 Then
            Drive = Drive.Substring(0, 1).ToUpper()
        End If
        If Not Drive Like "[A-Z]" Then
            Drive = "C"
        End If
        Dim Volser As Integer
        Dim drivepath As String = Drive & ":\"
        Dim namelen As Integer = MAX_FILENAME_LEN
        Dim maxcomp As Integer = 0
        Dim filesysflags As Integer = 0
        ' The same buffer receives both the volume name and the file system name, and only the
        ' serial is kept. The call's return value is not checked, so on failure Volser keeps its
        ' default of 0.
        GetVolumeInformation(drivepath, filenamebuff, namelen, _
            Volser, maxcomp, filesysflags, filenamebuff, MAX_FILENAME_LEN)

        ' Volser is a signed Integer, so a serial with its high bit set prints as a negative
        ' number.
        Result = Volser.ToString()
    End Sub

    Public Function GetDriveSerial(ByVal Drive As String, ByRef MaxLength As Short) As String
        Dim filenamebuff As String = Space(MAX_FILENAME_LEN)
        If Drive.Length > 1 Then
            Drive = Drive.Substring(0, 1).ToUpper()
        End If
        If Not Drive Like "[A-Z]" Then
            Drive = "C"
        End If
        Dim Volser As Integer
        Dim drivepath As String = Drive & ":\"
        Dim namelen As Integer = MAX_FILENAME_LEN
        Dim maxcomp As Integer = 0
        Dim filesysflags As Integer = 0
        GetVolumeInformation(drivepath, filenamebuff, namelen, _
            Volser, maxcomp, filesysflags, filenamebuff, MAX_FILENAME_LEN)

        ' Keeps the first MaxLength characters: serial 123456789 with MaxLength 4 gives "1234".
        ' Shorter text is returned whole, and a minus sign counts toward the length.
        Return (IIf(Len(Volser.ToString()) > MaxLength, Mid(Volser.ToString(), 1, MaxLength), Volser.ToString()))
    End Function
End Module
