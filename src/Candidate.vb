' One shortlist entry: a candidate put forward for a vacancy at a company, with its four status
' flags. listBox1 shows it through ToString.
Public Class Candidate
	Public Property ShortListid As Integer
	Public Property candidateid As String
	Public Property displayname As String
	Public Property VacancyId As String
	Public Property company As String
	Public Property username As String
	Public Property offered As Boolean
	Public Property accepted As Boolean
	Public Property rejected As Boolean
	Public Property withdrawn As Boolean

	Public Overrides Function ToString() As String
		Return displayname
	End Function
End Class
