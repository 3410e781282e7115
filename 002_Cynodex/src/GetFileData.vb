' Reads version details of a file by turning the text report of FileVersionInfo into lines and
' picking the line whose label matches an enum member's name. The constructor stores a default
' path, which the one-argument GetData overload uses; the two-argument overload takes any path.
Imports System.Diagnostics

Public Class GetFileData
#Region "Enums"
    Friend Enum DataValues
        FilePathAndName
        InternalName
        OriginalFilename
        FileVersion
        FileDescription
        Product
        ProductVersion
        IsDebug
        IsPatched
        Language
    End Enum
#End Region

    Private m_FilePathAndName As String = String.Empty

    Friend Function GetData(ByVal WhatData As DataValues) As String
        Return (GetData(m_FilePathAndName, WhatData))
    End Function

    Friend Function GetData(ByVal FileName As String, ByVal WhatData As DataValues) As String
        Dim RetVal As String
        Dim sSplits() As String
        Dim sName As String

        If Not System.IO.File.Exists(FileName) Then
            Return ("File does not exist!")
        End If
        ' The report is one "Label: value" entry per line.
        sSplits = Split(FileVersionInfo.GetVersionInfo(FileName).ToString, vbNewLine)
        sName = WhatData.ToString()
        RetVal = String.Empty
        ' Enum names are mapped to report labels: FilePathAndName becomes "File", and IsDebug and
        ' IsPatched lose their "Is" prefix.
        If (sName = "FilePathAndName") Then sName = "File"

        If sName.StartsWith("Is") Then
            sName = Mid(sName, 3)
        End If
        For i As Integer = 0 To UBound(sSplits)
            If sSplits(i).StartsWith(sName & ":") Then
                ' Splitting with a limit of 2 keeps later colons in the value, so "File:
                ' C:\a.dll" yields "  C:\a.dll". If several lines match, the last one wins.
                RetVal = Split(sSplits(i), ":", 2)(1)
            End If
        Next

        ' Strips the padding after the colon; the result is empty when no label matched.
        Return (LTrim(RetVal))
    End Function

    Public Property FileNameAndPath(ByVal FileName As String) As String
        Get
            Return (m_FilePathAndName)
        End Get
        Set(ByVal Value As String)
            m_FilePathAndName = Value
        End Set
    End Property

    Public Sub New(ByVal FilePathAndName As String)
        m_FilePathAndName = FilePathAndName
    End Sub

End Class
