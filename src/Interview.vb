' One interview of a shortlist entry, listed by its date and notes.
Public Class Interview
	Public Property InterviewDate As Date
	Public Property Notes As String

	Public Overrides Function ToString() As String
		Return InterviewDate.ToString("yyyy-MM-dd") & " " & Notes
	End Function
End Class
