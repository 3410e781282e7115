' Shared handlers, hooked to the system session events by the form's constructor, print why the
' user session is ending or has ended.
Imports Microsoft.Win32

Public Class Shutdown
	Public Shared Sub OnShuttingdown(ByVal sender As Object, ByVal e As SessionEndingEventArgs)
		Console.WriteLine("Shutting down - Reason is " & e.Reason)
	End Sub

	Public Shared Sub OnShutdown(ByVal sender As Object, ByVal e As SessionEndedEventArgs)
		Console.WriteLine("Shutdown - Reason is " & e.Reason)
	End Sub
End Class
