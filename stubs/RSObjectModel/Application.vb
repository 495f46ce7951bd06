' Stand-in for the host recruitment program's object model, which is not rebuilt here. Factory
' opens nothing: each call writes one line naming the record the host would open.
Public Class Application
	Public Class Factory
		Public Shared Sub ShowContact(id As String, name As String, mode As Integer)
			Console.WriteLine("ShowContact " & id & " " & name & " mode " & mode)
		End Sub

		Public Shared Sub ShowVacancy(id As String, company As String)
			Console.WriteLine("ShowVacancy " & id & " " & company)
		End Sub
	End Class
End Class
