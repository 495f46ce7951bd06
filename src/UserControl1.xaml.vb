' Code-behind for the candidates panel. It turns clicks into events for the host and keeps no
' candidate data of its own. Stage and period buttons mark the active choice by turning it White
' and the others Silver, and each raises its event. Clicking a list row reveals Grid2, the notify
' and open-record panel. Any stage or period change hides Grid2 again. The Company button shows
' only after the first stage or period click, and it opens a picker that reports the chosen
' company.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports RSFunctions2
Imports RSDatasave2
Public Class UserControl1
    Dim viewModel As New PendingViewModel
    Public Event ShowAll()
    Public Event Offered()
    Public Event Accepted()
    Public Event Rejected()
    Public Event Withdrawn()
    Public Event ReportDays(ByVal days As Integer)
    Public Event ShowCandidate()
    Public Event ShowVacancy()
    Public Event OfferedCheck(ByVal checked As Boolean)
    Public Event AcceptedCheck(ByVal checked As Boolean)
    Public Event RejectedCheck(ByVal checked As Boolean)
    Public Event WithdrawnCheck(ByVal checked As Boolean)
    Public Event CompanySelected(ByVal company As String)
    Public Sub New()
        InitializeComponent()
        viewModel.SetView(Me)
        Me.DataContext = viewModel
        ' Grid2, the picker and its Company button start hidden. Grid2 appears only after a row
        ' click, and button7 only once ClearButtons runs.
        Me.Grid2.Visibility = Windows.Visibility.Hidden
        Me.comboBox1.Visibility = Windows.Visibility.Hidden
        Me.button7.Visibility = Windows.Visibility.Hidden
    End Sub

    Private Sub UserControl1_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        viewModel.CloseDown()
    End Sub

    Private Sub ShowAllButton_Click(sender As Object, e As RoutedEventArgs) Handles ShowAllButton.Click
        ClearButtons()
        Me.ShowAllButton.SetValue(Control.ForegroundProperty, Brushes.White)
        ' The list header follows the chosen stage, so the host's list and the caption stay in
        ' step.
        Me.TextBlock3.Text = "Pending"
        RaiseEvent ShowAll()
    End Sub
    Private Sub Button2_Click(sender As Object, e As RoutedEventArgs) Handles Button2.Click
        Try
            ClearButtons()
            Me.Button2.SetValue(Control.ForegroundProperty, Brushes.White)
            Me.TextBlock3.Text = "Offered Candidates"
            RaiseEvent Offered()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub Button3_Click(sender As Object, e As RoutedEventArgs) Handles Button3.Click
        ClearButtons()
        Me.Button3.SetValue(Control.ForegroundProperty, Brushes.White)
        Me.TextBlock3.Text = "Accepted Candidates"
        RaiseEvent Accepted()
    End Sub

    Private Sub Button4_Click(sender As Object, e As RoutedEventArgs) Handles Button4.Click
        ClearButtons()
        Me.Button4.SetValue(Control.ForegroundProperty, Brushes.White)
        Me.TextBlock3.Text = "Rejected Candidates"
        RaiseEvent Rejected()
    End Sub

    Private Sub Button5_Click(sender As Object, e As RoutedEventArgs) Handles Button5.Click
        ClearButtons()
        Me.Button5.SetValue(Control.ForegroundProperty, Brushes.White)
        Me.TextBlock3.Text = "Withdrawn Candidates"
        RaiseEvent Withdrawn()
    End Sub
    ''' <summary>
    ''' Resets every stage button to Silver so the caller can then highlight just one. Grid2 is
    ''' hidden because the previously clicked row may no longer be listed. As a side effect it
    ''' reveals the Company button.
    ''' </summary>
    Private Sub ClearButtons()
        Me.Grid2.Visibility = Windows.Visibility.Hidden
        Me.ShowAllButton.SetValue(Control.ForegroundProperty, Brushes.Silver)
        Me.Button2.SetValue(Control.ForegroundProperty, Brushes.Silver)
        Me.Button3.SetValue(Control.ForegroundProperty, Brushes.Silver)
        Me.Button4.SetValue(Control.ForegroundProperty, Brushes.Silver)
        Me.Button5.SetValue(Control.ForegroundProperty, Brushes.Silver)
        Me.button7.Visibility = Windows.Visibility.Visible
    End Sub
    ''' <summary>
    ''' Runs for listBox1 and also for each template TextBlock, because the XAML wires them to this
    ''' handler. A click on text therefore runs it twice, and both runs select the same item.
    ''' </summary>
    Private Sub NameClicked(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles listBox1.PreviewMouseDown
        Try
            ' Walks up from the clicked element to its ListBoxItem. Clicks on empty space or the
            ' scrollbar yield Nothing, so Grid2 stays hidden.
            Dim item As ListBoxItem = DirectCast(ItemsControl.ContainerFromElement(listBox1, DirectCast(e.OriginalSource, DependencyObject)), ListBoxItem)
            If item Is Nothing Then
                Exit Sub
            End If
            ' Selection is set in the preview phase so the item is already selected when the panel
            ' appears.
            item.IsSelected = True
            Me.Grid2.Visibility = Windows.Visibility.Visible
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub


    Private Sub week_Click(sender As Object, e As RoutedEventArgs) Handles week.Click
        Me.ClearDayButtons()
        ' ClearButtons also runs here, so choosing a period leaves every stage button Silver,
        ' Pending included.
        Me.ClearButtons()
        Me.week.SetValue(Control.ForegroundProperty, Brushes.White)
        ' The span is passed as a day count: Week 7, Month 30, Quarter 90, All 5000.
        RaiseEvent ReportDays(7)
    End Sub

    Private Sub month_Click(sender As Object, e As RoutedEventArgs) Handles month.Click
        Me.ClearDayButtons()
        Me.ClearButtons()
        Me.month.SetValue(Control.ForegroundProperty, Brushes.White)
        RaiseEvent ReportDays(30)
    End Sub

    Private Sub quarter_Click(sender As Object, e As RoutedEventArgs) Handles quarter.Click
        Me.ClearDayButtons()
        Me.ClearButtons()
        Me.quarter.SetValue(Control.ForegroundProperty, Brushes.White)
        RaiseEvent ReportDays(90)
    End Sub

    Private Sub All_Click(sender As Object, e As RoutedEventArgs) Handles All.Click
        Me.ClearDayButtons()
        Me.ClearButtons()
        Me.All.SetValue(Control.ForegroundProperty, Brushes.White)
        RaiseEvent ReportDays(5000)
    End Sub
    Private Sub ClearDayButtons()
        Me.Grid2.Visibility = Windows.Visibility.Hidden
        Me.week.SetValue(Control.ForegroundProperty, Brushes.Silver)
        Me.month.SetValue(Control.ForegroundProperty, Brushes.Silver)
        Me.quarter.SetValue(Control.ForegroundProperty, Brushes.Silver)
        Me.All.SetValue(Control.ForegroundProperty, Brushes.Silver)
    End Sub

    ''' <summary>
    ''' Acts on whatever row the host tracks; this control passes no item.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As RoutedEventArgs) Handles Button1.Click
        RaiseEvent ShowVacancy()
    End Sub

    Private Sub Button6_Click(sender As Object, e As RoutedEventArgs) Handles Button6.Click
        RaiseEvent ShowCandidate()
    End Sub

    ''' <summary>
    ''' Each checkbox pairs Checked and Unchecked into one event carrying the new state. Setting
    ''' IsChecked from code raises it too.
    ''' </summary>
    Private Sub CheckBox1_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBox1.Checked
        RaiseEvent OfferedCheck(True)
    End Sub

    Private Sub CheckBox1_Unchecked(sender As Object, e As RoutedEventArgs) Handles CheckBox1.Unchecked
        RaiseEvent OfferedCheck(False)
    End Sub
    Private Sub CheckBox2_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBox2.Checked
        RaiseEvent AcceptedCheck(True)
    End Sub

    Private Sub CheckBox2_Unchecked(sender As Object, e As RoutedEventArgs) Handles CheckBox2.Unchecked
        RaiseEvent AcceptedCheck(False)
    End Sub

    Private Sub CheckBox3_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBox3.Checked
        RaiseEvent RejectedCheck(True)
    End Sub

    Private Sub CheckBox3_UnChecked(sender As Object, e As RoutedEventArgs) Handles CheckBox3.Unchecked
        RaiseEvent RejectedCheck(False)
    End Sub

    Private Sub CheckBox4_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBox4.Checked
        RaiseEvent WithdrawnCheck(True)
    End Sub

    Private Sub CheckBox4_UnChecked(sender As Object, e As RoutedEventArgs) Handles CheckBox4.Unchecked
        RaiseEvent WithdrawnCheck(False)
    End Sub

    ''' <summary>
    ''' button7 and comboBox1 occupy the same spot on the right, so the picker covers the button
    ''' while open.
    ''' </summary>
    Private Sub button7_Click(sender As Object, e As RoutedEventArgs) Handles button7.Click
        Me.comboBox1.Visibility = Windows.Visibility.Visible
        Me.comboBox1.IsDropDownOpen = True
    End Sub

    ''' <summary>
    ''' Fires only when the selection actually changes, so re-picking the current company raises
    ''' nothing. The item is reported as its ToString text.
    ''' </summary>
    Private Sub comboBox1_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles comboBox1.SelectionChanged
        Me.comboBox1.Visibility = Windows.Visibility.Hidden
        RaiseEvent CompanySelected(comboBox1.SelectedItem.ToString)
    End Sub
End Class
