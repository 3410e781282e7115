Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private Sub BuildWelcome(ByVal Show As Boolean)
    End Sub
    Private Sub BuildUserInformation(ByVal Show As Boolean)
    End Sub
    Private Sub BuildDataEntry(ByVal Show As Boolean)
    End Sub
    Private Sub BuildPeriods(ByVal Show As Boolean)
    End Sub
    Private Sub BuildFertility(ByVal Show As Boolean)
    End Sub
    Private Sub ButtonsClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub PeriodListClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub VersionClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub CheckRegistrationInput(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Private Function SendMessage(ByVal What As String) As Boolean
    End Function
End Class
