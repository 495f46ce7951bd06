' The panel's data. PendingViewModel hands it the candidates and companies collections, which it
' fills in place. Each stage query (GetAll, GetOffered...) lists the shortlist entries of the last
' ReportDays days, of the chosen company once Refresh has chosen one, and is remembered so Refresh
' can run it again. SetStatus saves one flag and sets it on the listed Candidate too. The data lives
' in SQLite; Schema.sql, beside the program, is applied when a Model opens its database.
Public Class Model
	' The connection setting: a database file beside the program, unless a host or a test points it
	' elsewhere before a Model is made.
	Public Shared Property ConnectionString As String = "Data Source=" & Path.Combine(AppContext.BaseDirectory, "candidates.db")

	Public Property CandidatesList As ObservableCollection(Of Candidate)
	Public Property CompanyList As List(Of String)
	Public Property Interviews As ObservableCollection(Of Interview)
	Public Property ReportDays As Integer = 5000
	Private company As String
	' The flag column of the last stage; Nothing for Pending, every entry.
	Private stage As String

	Public Sub New()
		Using connection = Open(), command = connection.CreateCommand()
			command.CommandText = File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "Schema.sql"))
			command.ExecuteNonQuery()
		End Using
	End Sub

	Private Function Open() As SqliteConnection
		Dim connection As New SqliteConnection(ConnectionString)
		connection.Open()
		Return connection
	End Function

	Public Sub GetCompanies()
		CompanyList.Clear()
		Using connection = Open(), command = connection.CreateCommand()
			command.CommandText = "SELECT DISTINCT company FROM shortlist WHERE company IS NOT NULL ORDER BY company"
			Using reader = command.ExecuteReader()
				While reader.Read()
					CompanyList.Add(reader.GetString(0))
				End While
			End Using
		End Using
	End Sub

	Public Sub GetAll()
		Query(Nothing)
	End Sub

	Public Sub GetOffered()
		Query("offered")
	End Sub

	Public Sub GetAccepted()
		Query("accepted")
	End Sub

	Public Sub GetRejected()
		Query("rejected")
	End Sub

	Public Sub GetWithdrawn()
		Query("withdrawn")
	End Sub

	' Chooses the company and runs the last stage query again for it alone.
	Public Sub Refresh(company As String)
		Me.company = company
		Query(stage)
	End Sub

	Private Sub Query(flag As String)
		stage = flag
		CandidatesList.Clear()
		Using connection = Open(), command = connection.CreateCommand()
			command.CommandText = "SELECT id, candidateid, displayname, vacancyid, company, username, offered, accepted, rejected, withdrawn " &
				"FROM shortlist WHERE shortlisted >= date('now', @days)"
			command.Parameters.AddWithValue("@days", "-" & ReportDays & " days")
			If flag IsNot Nothing Then command.CommandText &= " AND " & flag & " = 1"
			If company IsNot Nothing Then
				command.CommandText &= " AND company = @company"
				command.Parameters.AddWithValue("@company", company)
			End If
			command.CommandText &= " ORDER BY shortlisted DESC, id"
			Using reader = command.ExecuteReader()
				While reader.Read()
					CandidatesList.Add(New Candidate With {
						.ShortListid = reader.GetInt32(0), .candidateid = reader(1).ToString(),
						.displayname = reader(2).ToString(), .VacancyId = reader(3).ToString(),
						.company = reader(4).ToString(), .username = reader(5).ToString(),
						.offered = reader.GetBoolean(6), .accepted = reader.GetBoolean(7),
						.rejected = reader.GetBoolean(8), .withdrawn = reader.GetBoolean(9)})
				End While
			End Using
		End Using
	End Sub

	' status is the flag's name as the view model sends it: Offered, Accepted, Rejected or Withdrawn.
	Public Sub SetStatus(shortListId As Integer, status As String, checked As Boolean)
		Using connection = Open(), command = connection.CreateCommand()
			command.CommandText = "UPDATE shortlist SET " & status & " = @checked WHERE id = @id"
			command.Parameters.AddWithValue("@checked", checked)
			command.Parameters.AddWithValue("@id", shortListId)
			command.ExecuteNonQuery()
		End Using
		For Each entry In CandidatesList.Where(Function(c) c.ShortListid = shortListId)
			CallByName(entry, status, CallType.Let, checked)
		Next
	End Sub

	Public Sub GetInterviews(candidate As Candidate)
		Interviews = New ObservableCollection(Of Interview)
		Using connection = Open(), command = connection.CreateCommand()
			command.CommandText = "SELECT date, notes FROM interview WHERE shortlistid = @id ORDER BY date"
			command.Parameters.AddWithValue("@id", candidate.ShortListid)
			Using reader = command.ExecuteReader()
				While reader.Read()
					Interviews.Add(New Interview With {.InterviewDate = reader.GetDateTime(0), .Notes = reader(1).ToString()})
				End While
			End Using
		End Using
	End Sub
End Class
