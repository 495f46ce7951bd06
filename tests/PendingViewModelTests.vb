' Tests of what the panel does, through PendingViewModel as UserControl1 joins it. WPF does not run
' here, so a view event is stood for by calling the private handler SetView would have attached.
' Model's connection setting is shared, so these tests stay in one class, which xunit runs in turn.
Public Class PendingViewModelTests
	' Ann is 2 days old, Bob 20, Cy 60, Di 400; each holds one flag.
	Private Const Entries As String =
		"INSERT INTO shortlist (id, candidateid, displayname, vacancyid, company, username, shortlisted, offered, accepted, rejected, withdrawn) VALUES " &
		"(1, 'C1', 'Ann', 'V1', 'Acme', 'jo', date('now', '-2 days'), 1, 0, 0, 0), " &
		"(2, 'C2', 'Bob', '', 'Bolt', 'al', date('now', '-20 days'), 0, 1, 0, 0), " &
		"(3, 'C3', 'Cy', 'V3', 'Acme', 'jo', date('now', '-60 days'), 0, 0, 1, 0), " &
		"(4, 'C4', 'Di', 'V4', 'Bolt', 'al', date('now', '-400 days'), 0, 0, 0, 1); " &
		"INSERT INTO interview VALUES (1, '2026-03-09', 'second'), (1, '2026-03-02', 'first'), (2, '2026-03-05', 'other');"

	' Points Model at a new database holding Entries and makes the view model the view would make.
	Private Function NewViewModel() As PendingViewModel
		Model.ConnectionString = "Data Source=" & Path.GetTempFileName()
		Dim schema As New Model
		Using connection As New SqliteConnection(Model.ConnectionString), command = connection.CreateCommand()
			connection.Open()
			command.CommandText = Entries
			command.ExecuteNonQuery()
		End Using
		Return New PendingViewModel
	End Function

	' What the view's event would reach: the handler of that name.
	Private Sub Raise(viewModel As PendingViewModel, handler As String, ParamArray args As Object())
		GetType(PendingViewModel).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(viewModel, args)
	End Sub

	Private Function Names(viewModel As PendingViewModel) As String
		Return String.Join(" ", viewModel.CandidatesList)
	End Function

	<Fact>
	Public Sub OpeningThePanelListsTheCompanies()
		Assert.Equal({"Acme", "Bolt"}, NewViewModel().CompanyList)
	End Sub

	<Fact>
	Public Sub EachStageListsItsEntries()
		Dim viewModel = NewViewModel()
		Dim lists = {"OnShowAll", "OnOffered", "OnAccepted", "OnRejected", "OnWithdrawn"}.Select(
			Function(handler)
				Raise(viewModel, handler)
				Return Names(viewModel)
			End Function).ToArray()
		Assert.Equal({"Ann Bob Cy Di", "Ann", "Bob", "Cy", "Di"}, lists)
	End Sub

	<Fact>
	Public Sub APeriodClearsTheListAndLeavesOutOlderEntries()
		Dim viewModel = NewViewModel()
		Raise(viewModel, "OnShowAll")
		Raise(viewModel, "OnReportDays", 30)
		Assert.Empty(viewModel.CandidatesList)
		Raise(viewModel, "OnShowAll")
		Assert.Equal("Ann Bob", Names(viewModel))
		Raise(viewModel, "OnReportDays", 7)
		Raise(viewModel, "OnAccepted")
		Assert.Empty(viewModel.CandidatesList)
	End Sub

	<Fact>
	Public Sub ACompanyRerunsTheLastStageAndFiltersTheNextOnes()
		Dim viewModel = NewViewModel()
		Raise(viewModel, "OnShowAll")
		Raise(viewModel, "OnCompanySelected", "Acme")
		Assert.Equal("Ann Cy", Names(viewModel))
		Raise(viewModel, "OnAccepted")
		Assert.Empty(viewModel.CandidatesList)
		Raise(viewModel, "OnCompanySelected", "Bolt")
		Assert.Equal("Bob", Names(viewModel))
	End Sub

	<Fact>
	Public Sub SelectingACandidateShowsItsFlagsUserAndInterviews()
		Dim viewModel = NewViewModel()
		Raise(viewModel, "OnShowAll")
		viewModel.SelectedCandidate = viewModel.CandidatesList(0)
		Assert.Equal({True, False, False, False}, {viewModel.Offered, viewModel.Accepted, viewModel.Rejected, viewModel.Withdrawn})
		Assert.Equal("jo", viewModel.Username)
		Assert.Equal({"2026-03-02 first", "2026-03-09 second"}, viewModel.Interviews.Select(Function(i) i.ToString()))
	End Sub

	<Fact>
	Public Sub AChangedStatusIsSavedAndSetOnTheListedCandidate()
		Dim viewModel = NewViewModel()
		Raise(viewModel, "OnShowAll")
		Dim bob = viewModel.CandidatesList(1)
		viewModel.SelectedCandidate = bob
		Raise(viewModel, "OnOfferedCheck", True)
		Raise(viewModel, "OnAcceptedCheck", False)
		Raise(viewModel, "OnWithdrawnCheck", True)
		Assert.Equal({True, False, False, True}, {bob.offered, bob.accepted, bob.rejected, bob.withdrawn})
		Dim reopened As New PendingViewModel
		Raise(reopened, "OnOffered")
		Assert.Equal("Ann Bob", Names(reopened))
		Raise(reopened, "OnAccepted")
		Assert.Empty(reopened.CandidatesList)
	End Sub

	<Fact>
	Public Sub TheHostOpensTheContactAndTheVacancyButNoEmptyVacancy()
		Dim viewModel = NewViewModel()
		Dim written As New StringWriter
		Console.SetOut(written)
		Raise(viewModel, "OnShowAll")
		viewModel.SelectedCandidate = viewModel.CandidatesList(0)
		Raise(viewModel, "OnShowCandidate")
		Raise(viewModel, "OnShowVacancy")
		viewModel.SelectedCandidate = viewModel.CandidatesList(1)
		Raise(viewModel, "OnShowVacancy")
		Assert.Equal("ShowContact C1 Ann mode 2|ShowVacancy V1 Acme|", written.ToString().Replace(Environment.NewLine, "|"))
	End Sub
End Class
