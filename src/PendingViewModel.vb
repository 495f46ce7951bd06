' Sits between the UserControl1 view and a Model. The constructor creates the Model, hands it the
' candidates and companies collections, and asks it for companies. SetView must then be called
' with the view so its button, checkbox and company events reach the handlers here. Those handlers
' forward each request to a Model query, status update or host pop-up, and CloseDown detaches them
' again. Selecting a candidate copies its status flags and username into bindable properties and
' loads its interviews. Every property setter raises PropertyChanged with the property's own name
' so WPF bindings refresh.
Imports System
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Public Class PendingViewModel
	Implements INotifyPropertyChanged
	
	Private candidates As New ObservableCollection(Of Candidate)
	Private companies As New List(Of String)
	'so it can get hold of things that are in the view:
	Private view As UserControl1
	Private model As Model
	
	'and make our own event delegate for property-changed
	#Region "INotifyPropertyChanged Members"
	 
		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
		
		Public Sub New()
			model = New Model
			model.CandidatesList = candidates
			model.CompanyList = companies 
			model.GetCompanies
			RaiseEvent PropertyChanged (Me,new PropertyChangedEventArgs("CompanyList")) 
		End Sub
		private interviews1 as ObservableCollection (of Interview)
		Public Property Interviews () as ObservableCollection (Of Interview)
			Get
				Return interviews1
			End Get
			Set
				interviews1 = Value
				RaiseEvent PropertyChanged (Me, new PropertyChangedEventArgs ("Interviews"))
			End Set
		End Property
		
		''' <summary>
		''' Model was given the earlier list in the constructor, and this setter does not pass the
		''' new list to it; the same holds for CandidatesList below.
		''' </summary>
		Public Property CompanyList () As List (of String)
			Get
				Return companies
			End Get
			Set
				companies = Value
				RaiseEvent PropertyChanged (Me,new PropertyChangedEventArgs("CompanyList"))
			End Set
		End Property
		
		''expose the listbox of candidates for biding in xaml
		Public Property CandidatesList as ObservableCollection(of Candidate)
			Get
				return candidates
			End Get
			Set
				candidates = value
				RaiseEvent PropertyChanged (Me,new PropertyChangedEventArgs("CandidatesList"))
			End Set
		End Property
			
		private selectedcandidate1 as Candidate
		
		Public Property SelectedCandidate as Candidate
			Get
				Return selectedcandidate1
			End Get
			Set
				' The field must be set first, because VB names are case-insensitive:
				' selectedcandidate on the next lines calls the SelectedCandidate getter, which
				' returns this field. A value of Nothing makes those lines throw
				' NullReferenceException.
				selectedcandidate1 = value
				'and update model, which is what will be interrogated by 
				'viewmodel
				rejected = selectedcandidate.rejected
				' Each of these assignments goes through the matching property, so each one raises
				' its own PropertyChanged for the view.
				accepted = selectedcandidate.accepted
				offered = selectedcandidate.offered
				withdrawn = selectedcandidate.withdrawn
				username = selectedcandidate.username
				' Interviews is read from Model right after GetInterviews runs for this candidate.
				' Assigning it through the Interviews property raises the change notice for the
				' interview list.
				model.GetInterviews(selectedcandidate1)
				interviews = model.Interviews
				RaiseEvent PropertyChanged (Me,new PropertyChangedEventArgs ("SelectedCandidate"))
			End Set
		End Property
		'exposed as text in the view
		private username1 as string
		Public Property Username () as string
			Get
				Return username1
			End Get
			Set
				username1 = VAlue
				RaiseEvent PropertyChanged (Me, new PropertyChangedEventArgs ("Username"))
			End Set
		End Property 
		
		#Region "CandidateStatuses"
			'couldn't work out to bind to them in XAML so now it goes here:
			Private rejected1 as boolean
			''' <summary>
			''' These four flags are only filled from the selected candidate. Setting them does not
			''' write back to the candidate or to Model; status changes go through the On...Check
			''' handlers instead.
			''' </summary>
			Public Property Rejected() as boolean
				Get
					Return Rejected1
				End Get
				Set
					rejected1  = value
					RaiseEvent PropertyChanged (Me,new PropertyChangedEventArgs("Rejected")) 
				End Set
			End Property
			
			Private offered1 as boolean
			Public Property Offered () as boolean
				Get
					Return offered1
				End Get
				Set
					offered1 = value
					RaiseEvent PropertyChanged (Me,new PropertyChangedEventArgs("Offered")) 
				End Set
			End Property
			
			private accepted1 as boolean
			Public Property Accepted () as boolean
				Get
					Return accepted1
				End Get
				Set
					accepted1 = value
					RaiseEvent PropertyChanged (Me,new PropertyChangedEventArgs("Accepted")) 
				End Set
			End Property
			
			
			private withdrawn1 as boolean
			Public Property Withdrawn () as boolean
				Get
					Return withdrawn1
				End Get
				Set
					withdrawn1 = value
					RaiseEvent PropertyChanged (Me,new PropertyChangedEventArgs("Withdrawn")) 
				End Set
			End Property
		#End Region
		
	#End Region
	
	''' <summary>
	''' Until this runs, no view event is handled. Every check and show handler below reads
	''' SelectedCandidate, so those events need a candidate to be selected first.
	''' </summary>
	Public Sub SetView (vw as UserControl1) 
		view = vw
		'Bind to the events raised from the view. This method is called from 
		'the constructor of the View (i.e the userControl1.xaml.vb file)
		AddHandler view.ShowAll, AddressOf OnShowAll
		AddHandler view.Offered, AddressOf OnOffered
		AddHandler view.Accepted, AddressOf OnAccepted
		AddHandler view.Rejected, AddressOf OnRejected
		AddHandler view.Withdrawn, AddressOf OnWithdrawn
		AddHandler view.ReportDays, AddressOf OnReportDays
		AddHandler view.ShowCandidate, AddressOf OnShowCandidate
		AddHandler view.ShowVacancy, AddressOf OnShowVacancy
		AddHandler view.OfferedCheck, AddressOf OnOfferedCheck
		AddHandler view.AcceptedCheck, AddressOf OnAcceptedCheck
		AddHandler view.RejectedCheck, AddressOf OnRejectedCheck
		AddHandler view.WithdrawnCheck, AddressOf OnWithdrawnCheck
		AddHandler view.CompanySelected, AddressOf OnCompanySelected
	End Sub
	

	
	''' <summary>
	''' A new company name is passed to Model.Refresh.
	''' </summary>
	Private Sub OnCompanySelected (company as string) 
		model.Refresh(company)
	End Sub
	
	Private Sub OnWithdrawnCheck (checked as boolean) 
		' The four check handlers differ only in the status name sent with the candidate's
		' ShortListid and the new checked state; for example, unticking Withdrawn sends
		' "Withdrawn" and False.
		model.SetStatus(selectedcandidate.ShortListid,"Withdrawn", checked)
	End Sub
	
	Private Sub OnRejectedCheck (checked as boolean) 
		model.SetStatus(selectedcandidate.ShortListid,"Rejected", checked)
	End Sub
	
	Private Sub OnAcceptedCheck (checked as boolean) 
		model.SetStatus(selectedcandidate.ShortListid,"Accepted", checked)
	End Sub
	
	Private Sub OnOfferedCheck (checked as boolean) 
		model.SetStatus(selectedcandidate.ShortListid,"Offered", checked)
	End Sub
	
	Private Sub OnShowCandidate() 
		' Opens the contact through the host application's factory, using the candidate's id and
		' display name.
		RSObjectModel.Application.Factory.ShowContact (selectedcandidate.candidateid, selectedcandidate.displayname, 2)'pops-up contact
	End Sub
	
	Private Sub OnShowVacancy()
		' If VacancyId is Nothing or empty, nothing is opened.
		If not string.isnullorempty (SelectedCandidate.VacancyId) Then
			RSObjectModel.Application.Factory.ShowVacancy (selectedcandidate.vacancyid, selectedcandidate.company)
		End If
	End Sub
	
	'Handle actual events raised from the view and call appropriate 
	'command methods on the ViewModel:
	Private Sub OnShowAll()	
		' The filter handlers only forward the request to Model. Nothing here copies a result into
		' the candidate list.
		model.GetAll
	End Sub
	
	Private Sub OnOffered ()
		model.GetOffered
	End Sub

	Private Sub OnAccepted () 
		model.GetAccepted
	End Sub

	Private Sub OnRejected () 
		 model.GetRejected
	End Sub

	Private Sub OnWithdrawn () 
		model.GetWithdrawn
	End Sub

	Private Sub OnReportDays (days as Integer) 
		' The new period is stored on Model. Clearing the shared candidate collection raises
		' CollectionChanged, which empties the bound list until another query runs.
		model.ReportDays = days 
		candidates.Clear( )
	End Sub

	'added method called by view, to detach the 
	'event handlers: 
	Public Sub CloseDown( ) 
		' This removes exactly the thirteen handlers added in SetView. It needs SetView to have
		' run, because view must not be Nothing here. Once both references are cleared, any later
		' handler call or candidate selection would throw.
		RemoveHandler view.ShowAll, AddressOf OnShowAll
		RemoveHandler view.Offered, AddressOf OnOffered
		RemoveHandler view.Accepted, AddressOf OnAccepted
		RemoveHandler view.Rejected, AddressOf OnRejected
		RemoveHandler view.Withdrawn, AddressOf OnWithdrawn
		RemoveHandler view.ReportDays, AddressOf OnReportDays
		RemoveHandler view.ShowCandidate, AddressOf OnShowCandidate 
		RemoveHandler view.ShowVacancy, AddressOf OnShowVacancy
		RemoveHandler view.OfferedCheck, AddressOf OnOfferedCheck 
		RemoveHandler view.AcceptedCheck, AddressOf OnAcceptedCheck
		RemoveHandler view.RejectedCheck, AddressOf OnRejectedCheck
		RemoveHandler view.WithdrawnCheck, AddressOf OnWithdrawnCheck
		RemoveHandler view.CompanySelected, AddressOf OnCompanySelected
		view = Nothing
		model = Nothing
	End Sub
	
End Class
