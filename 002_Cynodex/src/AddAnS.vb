''' <summary>
''' Returns the plural suffix "s" for every count except exactly 1, so zero and negative counts also
''' get "s".
''' </summary>
Public Class AddAnS
    Function AddS(ByVal ValueToCheck As Integer) As String
        Try
            Return (If(ValueToCheck = 1, String.Empty, "s"))
        Catch ex As Exception
            Return (String.Empty)
        End Try
    End Function
End Class
