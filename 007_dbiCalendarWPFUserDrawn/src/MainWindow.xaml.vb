Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows.Navigation
Imports System.Windows.Shapes
Imports Dbi.WPFControl.dbiCalendar

''' <summary>
''' Interaction logic for MainWindow.xaml
''' </summary>
Partial Public Class MainWindow

	Public Sub New
		' This call is required by the designer.
		InitializeComponent()
		' Add any initialization after the InitializeComponent() call.
	End Sub

#Region "dbiCalendar Events"
	''' <summary>
	''' WPF can raise Loaded again when the control re-enters the visual tree, for example when its
	''' tab is shown again. The Appointments.Count check means the sample data is seeded only while
	''' the control has no appointments, so locations and meetings are never added twice.
	''' </summary>
	Private Sub dbiCalendarWPF1_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles dbiCalendarWPF1.Loaded
		' **** Add Sample Data to WPFControl ****
		If dbiCalendarWPF1.Appointments.Count = 0 Then
			' Setting DateStart and DateEnd to the same day gives a one-day range. Date must be
			' set before the load calls, because LoadAppointments uses it as the base day for
			' every meeting time.
			dbiCalendarWPF1.DateEnd = Today
			dbiCalendarWPF1.DateStart = Today
			dbiCalendarWPF1.Date = Today

			' Locations must be loaded first. LoadAppointments indexes Locations(0) through
			' Locations(3), and LoadCustomAreas later uses Locations(2).
			LoadLocations
			LoadAppointments

			' Scrolls the time grid so 7:00 sits at the top, just before the earliest 8:00
			' meetings.
			dbiCalendarWPF1.SetScrollToTime(Today.AddHours(7))

			' These states repeat the "calendarByDay" branch of calendarBy_Click, so the panel
			' starts as if Day had been chosen. Keep both lists in step when changing either one.
			CheckBoxCustomAreas.IsEnabled = True
			CheckBoxUDDates.IsEnabled = False
			CheckBoxUDAppointments.IsEnabled = True
			CheckBoxUDDVCells.IsEnabled = True
			CheckBoxUDDVHeaders.IsEnabled = True
			CheckBoxUDNavigation.IsEnabled = True
			CheckBoxUDWeekSummary.IsEnabled = False
			CheckBoxWeekendColor.IsEnabled = False
			CheckBoxSingleCalendarView.Visibility = System.Windows.Visibility.Collapsed
		End If
	End Sub

	''' <summary>
	''' Any button other than Next takes the Else path. Moving forward sets the later bound first,
	''' and moving back sets the earlier bound first, so DateStart is never after DateEnd between
	''' the two assignments.
	''' </summary>
	Private Sub dbiCalendarWPF1_NavigationButtonClick(sender As Object, e As Dbi.WPFControl.dbiCalendar.NavigationButtonClickEventArgs) Handles dbiCalendarWPF1.NavigationButtonClick
		Select Case dbiCalendarWPF1.ViewType
			Case enumViewType.Day
				' Day view moves one bound by a day and copies it to the other, keeping a
				' single-day range. For example, with both bounds on the 4th, Next makes DateEnd
				' the 5th and then DateStart the 5th.
				If e.Button = enumNavigationButton.Next Then
					dbiCalendarWPF1.DateEnd = dbiCalendarWPF1.DateEnd.AddDays(1)
					dbiCalendarWPF1.DateStart = dbiCalendarWPF1.DateEnd
				Else
					dbiCalendarWPF1.DateStart = dbiCalendarWPF1.DateStart.AddDays(-1)
					dbiCalendarWPF1.DateEnd = dbiCalendarWPF1.DateStart
				End If
			Case enumViewType.Week
				If e.Button = enumNavigationButton.Next Then
					' Both bounds shift by seven days, so the Monday-to-Sunday span set by
					' calendarBy_Click stays intact: a Monday–Sunday range moves to the following
					' Monday–Sunday.
					dbiCalendarWPF1.DateEnd = dbiCalendarWPF1.DateEnd.AddDays(7)
					dbiCalendarWPF1.DateStart = dbiCalendarWPF1.DateStart.AddDays(7)
				Else
					dbiCalendarWPF1.DateStart = dbiCalendarWPF1.DateStart.AddDays(-7)
					dbiCalendarWPF1.DateEnd = dbiCalendarWPF1.DateEnd.AddDays(-7)
				End If
			Case enumViewType.Month
				If e.Button = enumNavigationButton.Next Then
					' DateEnd is recomputed from the old DateStart rather than shifted, because
					' months differ in length. With DateStart on 1 January, Next gives DateEnd = 1
					' March minus one day, which is the last day of February, and then DateStart =
					' 1 February.
					dbiCalendarWPF1.DateEnd = dbiCalendarWPF1.DateStart.AddMonths(2).AddDays(-1)
					dbiCalendarWPF1.DateStart = dbiCalendarWPF1.DateStart.AddMonths(1)
				Else
					' DateStart steps back a month first, and DateEnd is then derived from it as
					' the day before the following month's first. So the 1st of March becomes the
					' 1st of February, ending on the last day of February.
					dbiCalendarWPF1.DateStart = dbiCalendarWPF1.DateStart.AddMonths(-1)
					dbiCalendarWPF1.DateEnd = dbiCalendarWPF1.DateStart.AddMonths(1).AddDays(-1)
				End If
		End Select
		' update the Date property to the DateStart
		dbiCalendarWPF1.Date = dbiCalendarWPF1.DateStart
	End Sub

	''' <summary>
	''' When the box is checked, the control skips its own painting and AfterUserDrawnAppointment
	''' draws the replacement. That handler reads e.Appointment.Text, not e.Text, so blanking e.Text
	''' here does not blank the drawn label.
	''' </summary>
	Private Sub dbiCalendarWPF1_BeforeUserDrawnAppointment(sender As Object, e As BeforeUserDrawnAppointmentEventArgs) Handles dbiCalendarWPF1.BeforeUserDrawnAppointment
		' IsChecked is a Nullable(Of Boolean). GetValueOrDefault treats the indeterminate Nothing
		' state as unchecked, and every check-box test in these handlers uses this pattern.
		If CheckBoxUDAppointments.IsChecked.GetValueOrDefault Then
			' Prevent the dbiCalendarWPF1 from painting any appointments
			e.PaintAppointment = False
			' Clear the text paramiter to prevent the dbiCalendarWPF1 from attaching tool tips
			e.Text = ""
		End If
	End Sub

	''' <summary>
	''' Children are added to e.Canvas in the order background, header, text, then icon, and later
	''' children draw on top of earlier ones. Reordering the Add calls changes which shapes cover
	''' which.
	''' </summary>
	Private Sub dbiCalendarWPF1_AfterUserDrawnAppointment(sender As Object, e As AfterUserDrawnAppointmentEventArgs) Handles dbiCalendarWPF1.AfterUserDrawnAppointment
		If CheckBoxUDAppointments.IsChecked.GetValueOrDefault Then
			Dim aptBackground As New Rectangle
			aptBackground.Fill = New SolidColorBrush(Color.FromArgb(220, 138, 213, 255)) 'Light Blue
			aptBackground.Height = e.Rect.Height
			aptBackground.Width = e.Rect.Width
			Dim aptHeader As New Rectangle()
			aptHeader.Height = 22.0
			' The header is 8 pixels narrower than the appointment and starts 4 pixels in, leaving
			' 4 pixels on each side. A 120-wide rect gives a 112-wide header running from Left+4
			' to Left+116.
			aptHeader.Width = e.Rect.Width - 8.0
			aptHeader.Fill = New SolidColorBrush(Color.FromArgb(255, 00, 00, 220)) 'Medium blue
			' ****** Set Radius ****
			aptBackground.RadiusX = 5
			aptBackground.RadiusY = 5
			aptHeader.RadiusX = 5
			aptHeader.RadiusY = 5
			' **** Set Position of Rectangle objects
			Canvas.SetTop(aptBackground, e.Rect.Top)
			Canvas.SetLeft(aptBackground, e.Rect.Left)
			Canvas.SetTop(aptHeader, e.Rect.Top + 4.0)
			Canvas.SetLeft(aptHeader, e.Rect.Left + 4.0)

			e.Canvas.Children.Add(aptBackground)
			e.Canvas.Children.Add(aptHeader)
			' ****** Create Text *************************
			Dim aptText As New TextBlock()
			' Sizes are taken from aptBackground, which was given e.Rect's size above. A 120×60
			' appointment gets a 110×55 text block placed at Left+10, Top+5.
			aptText.Height = aptBackground.Height - 5.0 ' 5 so the margin is 5 when rotated
			aptText.Width = aptBackground.Width - 10.0 ' - 10 for margin on both sides
			aptText.TextWrapping = TextWrapping.Wrap
			aptText.Text = e.Appointment.Text
			aptText.Foreground = New SolidColorBrush(Color.FromArgb(255, 255, 255, 255)) 'White

			Canvas.SetTop(aptText, e.Rect.Top + 5.0) ' Set the 5 pixel margin from the top of rectangle
			Canvas.SetLeft(aptText, e.Rect.Left + 10.0) ' Set the 10 pixel margin from the left side of the rectangle
			If Not e.Selected Then ' If the appointment is selected do not print the text, leave it for the edit box
				e.Canvas.Children.Add(aptText)
			End If
			' ****** Create Image *************
			If dbiCalendarWPF1.ViewType = enumViewType.Day Then
				Dim aptImage As New Image()
				aptImage.Source = New BitmapImage(New Uri("/dbiCalendarWPFUserDrawn;component/AppointmentEdit.png", UriKind.RelativeOrAbsolute))
				aptImage.Width = 16.0
				aptImage.Height = 16.0
				aptImage.Stretch = Stretch.Uniform
				Canvas.SetLeft(aptImage, e.Rect.Left + e.Rect.Width - aptImage.Width - 5.0) 'The 5 is a right margin of 5 pixels
				Canvas.SetTop(aptImage, e.Rect.Top + e.Rect.Height - aptImage.Height - 5.0) 'The 5 is a bottom margin of 5 pixels
				e.Canvas.Children.Add(aptImage)
			End If
		End If ' Checkbox is checked
	End Sub

	''' <summary>
	''' A header with no Location gets the formatted title and keeps its painted background.
	''' Location headers are blanked and left unpainted, because AfterUserDrawnDayHeader draws those
	''' itself. The Format pattern spells out the weekday and month names in full, with a two-digit
	''' day and a four-digit year.
	''' </summary>
	Private Sub dbiCalendarWPF1_BeforeUserDrawnDayHeader(sender As Object, e As BeforeUserDrawnDayHeaderEventArgs) Handles dbiCalendarWPF1.BeforeUserDrawnDayHeader
		If CheckBoxUDDVHeaders.IsChecked.GetValueOrDefault Then
			If e.Location Is Nothing Then
				e.Text = "Room Bookings for " & Format(e.Date, "dddd MMMM dd, yyyy")
				e.PaintBackground = True
			Else
				e.Text = ""
				e.PaintBackground = False
			End If
		End If
	End Sub

	''' <summary>
	''' Only headers that carry a Location are drawn here. A horizontal panel fills e.Rect and holds
	''' the room title followed by a 16-pixel icon. Headers with no Location keep the text set in
	''' BeforeUserDrawnDayHeader.
	''' </summary>
	Private Sub dbiCalendarWPF1_AfterUserDrawnDayHeader(sender As Object, e As AfterUserDrawnDayHeaderEventArgs) Handles dbiCalendarWPF1.AfterUserDrawnDayHeader
		If CheckBoxUDDVHeaders.IsChecked.GetValueOrDefault Then
			If Not e.Location Is Nothing Then
				' These objects do not need to exist outside the scope of this method
				' but are declared at the method level for code readability.
				Dim dHStackPanel As StackPanel
				Dim dHCalendarArrow As Image
				Dim dHLocation As TextBlock
				' Create a StackPanel object and put the day header
				' image and text inside it:
				dHStackPanel = New StackPanel()
				' Set the height, width, background, and positioning
				' properties of the StackPanel:
				dHStackPanel.Orientation = Orientation.Horizontal
				dHStackPanel.Width = e.Rect.Width
				dHStackPanel.Height = e.Rect.Height
				dHStackPanel.Background = New SolidColorBrush(Color.FromArgb(10, 0, 0, 0)) 'Transparent
				' Put a day header in the StackPanel:
				dHLocation = New TextBlock()
				dHLocation.Text = e.Location.Title
				' Subtracting 32 leaves room beside the title for the 16-pixel icon. A 150-wide
				' header gives a 118-wide title block, plus its own 4-pixel left margin.
				dHLocation.Width = dHStackPanel.Width - 32.0
				dHLocation.Margin = New Thickness(4, 8, 0, 0)
				dHStackPanel.Children.Add(dHLocation)
				' Put a post-it image in the StackPanel:
				dHCalendarArrow = New Image()
				dHCalendarArrow.Source = New BitmapImage(New Uri("/dbiCalendarWPFUserDrawn;component/166520.png", UriKind.RelativeOrAbsolute))
				dHCalendarArrow.Width = 16.0
				dHCalendarArrow.Height = 16.0
				dHCalendarArrow.HorizontalAlignment = System.Windows.HorizontalAlignment.Right
				dHStackPanel.Children.Add(dHCalendarArrow)
				' Position the StackPanel:
				Canvas.SetTop(dHStackPanel, e.Rect.Top)
				Canvas.SetLeft(dHStackPanel, e.Rect.Left)
				' Add the StackPanel to the Canvas object:
				e.Canvas.Children.Add(dHStackPanel)
			End If
		End If
	End Sub

	''' <summary>
	''' e.Start and e.End are compared as minutes after midnight (8 * 60 = 480), the same unit
	''' cellInCustomArea compares against TimeOfDay.TotalMinutes.
	''' </summary>
	Private Sub dbiCalendarWPF1_AfterUserDrawnDayViewCell(sender As Object, e As AfterUserDrawnDayViewCellEventArgs) Handles dbiCalendarWPF1.AfterUserDrawnDayViewCell
		If CheckBoxUDDVCells.IsChecked.GetValueOrDefault Then
			Dim cellText As TextBlock

			If CheckBoxCustomAreas.IsChecked.GetValueOrDefault Then
				' This label needs four things: Custom Areas checked, column 2 (the column this
				' code pairs with Locations(2), the room LoadCustomAreas gives its 8:00–12:00
				' area), a cell inside 480–720 minutes, and a matching non-daily area on the
				' calendar's current Date. A cell from 690 to 720 minutes (11:30–12:00) passes.
				If e.Column = 2 And e.Start >= 8 * 60 And e.End <= 12 * 60 And cellInCustomArea(e.Start, dbiCalendarWPF1.Date) Then
					cellText = New TextBlock
					cellText.Foreground = New SolidColorBrush(Color.FromArgb(128, 0, 0, 0)) 'Light grey
					cellText.Text = "UNAVAILABLE - Carpet Cleaning"
					' Position the TextBlock:
					Canvas.SetTop(cellText, e.Rect.Top + 6.0)
					Canvas.SetLeft(cellText, e.Rect.Left + 2.0)
					' Add the TextBlock to the Canvas object:
					e.Canvas.Children.Add(cellText)
				End If
			End If
			' The lunch label applies in every column and does not depend on Custom Areas being
			' checked. Cells inside 720–780 minutes match, for example 750–780 (12:30–13:00).
			If e.Start >= 12 * 60 And e.End <= 13 * 60 Then
				cellText = New TextBlock
				cellText.Foreground = New SolidColorBrush(Color.FromArgb(128, 0, 0, 0)) 'Light grey
				cellText.Text = "Locked during Lunch"
				' Position the TextBlock:
				Canvas.SetTop(cellText, e.Rect.Top + 6.0)
				Canvas.SetLeft(cellText, e.Rect.Left + 2.0)
				' Add the TextBlock to the Canvas object:
				e.Canvas.Children.Add(cellText)
			End If
		End If
	End Sub

	''' <summary>
	''' The navigation text shows the whole visible range. In Day view both ends name the same day.
	''' </summary>
	Private Sub dbiCalendarWPF1_BeforeUserDrawnNavigationArea(sender As Object, e As BeforeUserDrawnNavigationAreaEventArgs) Handles dbiCalendarWPF1.BeforeUserDrawnNavigationArea
		If CheckBoxUDNavigation.IsChecked.GetValueOrDefault Then
			e.Text = "From " & Format(dbiCalendarWPF1.DateStart, "dddd MMMM dd, yyyy") & " to " & Format(dbiCalendarWPF1.DateEnd, "dddd MMMM dd, yyyy")
		End If
	End Sub

	''' <summary>
	''' Each date cell gets three clickable 16-pixel icons in its bottom-left corner. With a 1-pixel
	''' margin on every side, each icon takes 18 pixels, so the strip needs 54. Each Tag holds the
	''' name that imgUDDates_MouseLeftButtonDown shows.
	''' </summary>
	Private Sub dbiCalendarWPF1_AfterUserDrawnDate(sender As Object, e As AfterUserDrawnDateEventArgs) Handles dbiCalendarWPF1.AfterUserDrawnDate
		Dim sMargin As Thickness
		Dim meetingsImage As Image
		Dim notesImage As Image
		Dim remindersImage As Image
		Dim UDStack As StackPanel

		If CheckBoxUDDates.IsChecked.GetValueOrDefault Then
			' Create a StackPanel object and put the day header
			' image and text inside it:
			UDStack = New StackPanel
			' A cell at least 54 pixels wide gets a 54×18 horizontal row. A narrower cell gets a
			' 18×54 vertical column, placed 54 pixels up from the cell bottom.
			If e.Rect.Width >= 54.0 Then
				' Set the height, width, background, and positioning
				' properties of the StackPanel:
				UDStack.Height = 18.0 ' 18 is the max height of this slider
				UDStack.Width = 54.0 ' 18 for each image 16 width + 1 margin on each side.
				UDStack.Orientation = Orientation.Horizontal
				' Position the StackPanel:
				Canvas.SetLeft(UDStack, e.Rect.Left)
				Canvas.SetTop(UDStack, e.Rect.Top + e.Rect.Height - 18.0)
			Else
				' Set the height, width, background, and positioning
				' properties of the StackPanel:
				UDStack.Height = 54.0 ' 18 for each image 16 height + 1 margin on each side.
				UDStack.Width = 18.0 ' 18 is the max width of this slider
				' Position the StackPanel:
				Canvas.SetLeft(UDStack, e.Rect.Left)
				Canvas.SetTop(UDStack, e.Rect.Top + e.Rect.Height - 54.0)
			End If
			' Put a day header in the StackPanel:
			sMargin = New Thickness(1)

			' The Tag string is read back by the click handler, so changing a Tag changes the
			' message text. Each draw creates new images and attaches the handler to them.
			meetingsImage = New Image() 'Meetings
			meetingsImage.Tag = "Meetings"
			meetingsImage.Width = 16.0
			meetingsImage.Height = 16.0
			meetingsImage.Margin = sMargin
			meetingsImage.Source = New BitmapImage(New Uri("/dbiCalendarWPFUserDrawn;component/Conference16B.png", UriKind.RelativeOrAbsolute))
			AddHandler meetingsImage.MouseLeftButtonDown, AddressOf imgUDDates_MouseLeftButtonDown
			UDStack.Children.Add(meetingsImage)

			notesImage = New Image() ' Notes
			notesImage.Tag = "Notes"
			notesImage.Width = 16.0
			notesImage.Height = 16.0
			notesImage.Margin = sMargin
			notesImage.Source = New BitmapImage(New Uri("/dbiCalendarWPFUserDrawn;component/doc_edit16B.png", UriKind.RelativeOrAbsolute))
			AddHandler notesImage.MouseLeftButtonDown, AddressOf imgUDDates_MouseLeftButtonDown
			UDStack.Children.Add(notesImage)

			remindersImage = New Image() ' Reminders
			remindersImage.Tag = "Reminders"
			remindersImage.Width = 16.0
			remindersImage.Height = 16.0
			remindersImage.Margin = sMargin
			remindersImage.Source = New BitmapImage(New Uri("/dbiCalendarWPFUserDrawn;component/AppointmentEdit.png", UriKind.RelativeOrAbsolute))
			AddHandler remindersImage.MouseLeftButtonDown, AddressOf imgUDDates_MouseLeftButtonDown
			UDStack.Children.Add(remindersImage)

			e.Canvas.Children.Add(UDStack)
		End If ' If CheckBoxUDDates Then
	End Sub

	''' <summary>
	''' A week counts as selected only when both e.Date and the following day are in SelectedDates.
	''' This is the same test WeekSummaryClick uses, so the text predicts what a click will do: with
	''' only e.Date selected, it reads "Click to Select".
	''' </summary>
	Private Sub dbiCalendarWPF1_BeforeUserDrawnWeekSummary(sender As Object, e As BeforeUserDrawnWeekSummaryEventArgs) Handles dbiCalendarWPF1.BeforeUserDrawnWeekSummary
		If CheckBoxUDWeekSummary.IsChecked.GetValueOrDefault Then
			If dbiCalendarWPF1.SelectedDates.Contains(e.Date) Then
				If dbiCalendarWPF1.SelectedDates.Contains(e.Date.AddDays(1)) Then
					e.Text = "Click to Unselect"
				Else
					e.Text = "Click to Select"
				End If
			Else
				e.Text = "Click to Select"
			End If
		End If ' If CheckBoxUDWeekSummary Then
	End Sub

	''' <summary>
	''' A click toggles the whole week. If the first two days are selected, every day from DateStart
	''' to DateEnd is removed; otherwise every day is added. Invalidate then redraws so the summary
	''' text reflects the change.
	''' </summary>
	Private Sub dbiCalendarWPF1_WeekSummaryClick(sender As Object, e As WeekSummaryClickEventArgs) Handles dbiCalendarWPF1.WeekSummaryClick
		If CheckBoxUDWeekSummary.IsChecked.GetValueOrDefault Then
			Dim sDate As Date
			Dim AddOrRemove As String

			sDate = e.DateStart
			AddOrRemove = "Add"

			If dbiCalendarWPF1.SelectedDates.Contains(e.DateStart) Then
				If dbiCalendarWPF1.SelectedDates.Contains(e.DateStart.AddDays(1)) Then 'Adding Weekends must be done a day at a time
					AddOrRemove = "Remove"
				End If
			End If

			' The loop includes DateEnd. If DateEnd is earlier than DateStart, the loop body never
			' runs.
			Do While sDate <= e.DateEnd
				If AddOrRemove = "Add" Then
					dbiCalendarWPF1.SelectedDates.Add(sDate)
				Else
					dbiCalendarWPF1.SelectedDates.Remove(sDate)
				End If
				sDate = sDate.AddDays(1)
			Loop
			dbiCalendarWPF1.Invalidate()
		End If
	End Sub
#End Region


#Region "Calendar View Buttons and Settings"
	''' <summary>
	''' One handler serves all three buttons and branches on the button's x:Name, so renaming a
	''' button in MainWindow.xaml needs the matching Case here. Each branch sets the view,
	''' appointment type and grouping, then a date range derived from Date, then which check boxes
	''' apply.
	''' </summary>
	Private Sub calendarBy_Click(sender As Object, e As RoutedEventArgs) Handles calendarByDay.Click, calendarByWeek.Click, calendarByMonth.Click
		Dim clickedBtn As Button = CType(sender, Button)
		Dim buttonName As String = clickedBtn.Name
		Dim firstMonday As Date, firstOfMonth As Date

		' The header font is reset to 14 on every click. Only the Month branch lowers it again, at
		' its end.
		dbiCalendarWPF1.DateHeaderFontSize = 14.0
		Select Case buttonName
			Case "calendarByDay"
				dbiCalendarWPF1.ViewType = enumViewType.Day
				dbiCalendarWPF1.SetScrollToTime(Today.Date.AddHours(7.0))
				dbiCalendarWPF1.AppointmentType = enumAppointmentType.Appointments
				dbiCalendarWPF1.GroupType = enumGroupType.CalendarColumnByLocationAllDatesOneColumn

				' Both paths set DateStart and DateEnd to Date and differ only in order. When Date
				' is past DateEnd, DateEnd moves first, so DateStart is never after DateEnd
				' between the two assignments.
				If dbiCalendarWPF1.Date > dbiCalendarWPF1.DateEnd Then
					dbiCalendarWPF1.DateEnd = dbiCalendarWPF1.Date
					dbiCalendarWPF1.DateStart = dbiCalendarWPF1.Date
				Else
					dbiCalendarWPF1.DateStart = dbiCalendarWPF1.Date
					dbiCalendarWPF1.DateEnd = dbiCalendarWPF1.Date
				End If

				CheckBoxCustomAreas.IsEnabled = True
				CheckBoxUDDates.IsEnabled = False
				CheckBoxUDAppointments.IsEnabled = True
				CheckBoxUDDVCells.IsEnabled = True
				CheckBoxUDDVHeaders.IsEnabled = True
				CheckBoxUDNavigation.IsEnabled = True
				CheckBoxUDWeekSummary.IsEnabled = False
				CheckBoxWeekendColor.IsEnabled = False
				CheckBoxSingleCalendarView.Visibility = System.Windows.Visibility.Collapsed
			Case "calendarByWeek"
				dbiCalendarWPF1.ViewType = enumViewType.Week
				dbiCalendarWPF1.AppointmentType = enumAppointmentType.Todo
				dbiCalendarWPF1.GroupType = enumGroupType.CalendarColumnByDateLocationOneColumn

				' getFirstMonday maps Monday to Saturday back to their Monday, and maps Sunday
				' forward to the next day. The range then runs from that Monday to the Sunday six
				' days later.
				firstMonday = getFirstMonday(dbiCalendarWPF1.Date)
				If firstMonday > dbiCalendarWPF1.DateEnd Then
					dbiCalendarWPF1.DateEnd = firstMonday.AddDays(6)
					dbiCalendarWPF1.DateStart = firstMonday
				Else
					dbiCalendarWPF1.DateStart = firstMonday
					dbiCalendarWPF1.DateEnd = firstMonday.AddDays(6)
				End If

				CheckBoxCustomAreas.IsEnabled = True
				CheckBoxUDDates.IsEnabled = True
				CheckBoxUDAppointments.IsEnabled = True
				CheckBoxUDDVCells.IsEnabled = False
				CheckBoxUDDVHeaders.IsEnabled = False
				CheckBoxUDNavigation.IsEnabled = True
				CheckBoxUDWeekSummary.IsEnabled = False
				CheckBoxWeekendColor.IsEnabled = True
				CheckBoxSingleCalendarView.Visibility = System.Windows.Visibility.Visible
			Case "calendarByMonth"
				dbiCalendarWPF1.ViewType = enumViewType.Month
				dbiCalendarWPF1.AppointmentType = enumAppointmentType.Todo
				dbiCalendarWPF1.GroupType = enumGroupType.CalendarColumnByDateLocationOneColumn
				' Subtracting Day − 1 days lands on the 1st: a Date on the 17th steps back 16
				' days. DateEnd is the 1st of the next month minus one day, which is the last day
				' of this month.
				firstOfMonth = dbiCalendarWPF1.Date.AddDays(dbiCalendarWPF1.Date.Day * -1 + 1)
				If firstOfMonth > dbiCalendarWPF1.DateEnd Then
					dbiCalendarWPF1.DateEnd = firstOfMonth.AddMonths(1).AddDays(-1)
					dbiCalendarWPF1.DateStart = firstOfMonth
				Else
					dbiCalendarWPF1.DateStart = firstOfMonth
					dbiCalendarWPF1.DateEnd = firstOfMonth.AddMonths(1).AddDays(-1)
				End If
				CheckBoxCustomAreas.IsEnabled = True
				CheckBoxUDDates.IsEnabled = True
				CheckBoxUDAppointments.IsEnabled = True
				CheckBoxUDDVCells.IsEnabled = False
				CheckBoxUDDVHeaders.IsEnabled = False
				CheckBoxUDNavigation.IsEnabled = True
				CheckBoxUDWeekSummary.IsEnabled = True
				CheckBoxWeekendColor.IsEnabled = True
				CheckBoxSingleCalendarView.Visibility = System.Windows.Visibility.Visible
				' If the checkbox.IsChecked equals False then the dbiCalendarWPF1 has multiple calendar columns
				' and the DateHeaderFontSize is reduced since the multiple column view of a Month view
				' is crowded.
				If CheckBoxSingleCalendarView.IsChecked = False Then dbiCalendarWPF1.DateHeaderFontSize = 10.0
		End Select
	End Sub

	''' <summary>
	''' Checking the appointments box turns off the control's time display. Invalidate makes the
	''' control redraw, so the Before/After handlers run again and read the new check state.
	''' </summary>
	Private Sub CheckBoxUD_Checked(sender As Object, e As System.Windows.RoutedEventArgs) Handles CheckBoxUDAppointments.Checked, CheckBoxUDDates.Checked, CheckBoxUDDVCells.Checked, CheckBoxUDDVHeaders.Checked, CheckBoxUDNavigation.Checked, CheckBoxUDWeekSummary.Checked
		Dim clickedCheckBox As CheckBox = CType(sender, CheckBox)
		If clickedCheckBox.Name = "CheckBoxUDAppointments" Then
			dbiCalendarWPF1.AppInfoDisplayTime = False
		End If
		dbiCalendarWPF1.Invalidate()
	End Sub

	''' <summary>
	''' This mirrors CheckBoxUD_Checked: clearing the appointments box restores AppInfoDisplayTime
	''' to True before the redraw.
	''' </summary>
	Private Sub CheckBoxUD_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs) Handles CheckBoxUDAppointments.Unchecked, CheckBoxUDDates.Unchecked, CheckBoxUDDVCells.Unchecked, CheckBoxUDDVHeaders.Unchecked, CheckBoxUDNavigation.Unchecked, CheckBoxUDWeekSummary.Unchecked
		Dim clickedCheckBox As CheckBox = CType(sender, CheckBox)
		If clickedCheckBox.Name = "CheckBoxUDAppointments" Then
			dbiCalendarWPF1.AppInfoDisplayTime = True
		End If
		dbiCalendarWPF1.Invalidate()
	End Sub

	''' <summary>
	''' LoadCustomAreas builds its areas from the calendar's Date at the moment of checking.
	''' Unchecking then checking again rebuilds them for whatever day is current.
	''' </summary>
	Private Sub CheckBoxCustomAreas_Checked(sender As Object, e As System.Windows.RoutedEventArgs) Handles CheckBoxCustomAreas.Checked
		LoadCustomAreas
	End Sub

	Private Sub CheckBoxCustomAreas_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs) Handles CheckBoxCustomAreas.Unchecked
		dbiCalendarWPF1.CustomAreas.Clear()
	End Sub

	''' <summary>
	''' Unchecking clears the whole WeekendDays collection, not just these two days.
	''' </summary>
	Private Sub CheckBoxWeekendColor_Checked(sender As Object, e As System.Windows.RoutedEventArgs) Handles CheckBoxWeekendColor.Checked
		dbiCalendarWPF1.WeekendDays.Add(DayOfWeek.Saturday)
		dbiCalendarWPF1.WeekendDays.Add(DayOfWeek.Sunday)
		dbiCalendarWPF1.Invalidate()
	End Sub

	Private Sub CheckBoxWeekendColor_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs) Handles CheckBoxWeekendColor.Unchecked
		dbiCalendarWPF1.WeekendDays.Clear()
		dbiCalendarWPF1.Invalidate()
	End Sub

	''' <summary>
	''' These values match the font rule at the end of calendarBy_Click's Month branch: one column
	''' uses 14-point headers, and several columns use 10.
	''' </summary>
	Private Sub CheckBoxSingleCalendarView_Checked(sender As Object, e As System.Windows.RoutedEventArgs) Handles CheckBoxSingleCalendarView.Checked
		' **** Set CalendarColumns Property to force dbiCalendarWPF1 to only show one calendar column **
		dbiCalendarWPF1.CalendarColumns = 1
		dbiCalendarWPF1.DateHeaderFontSize = 14.0
	End Sub

	Private Sub CheckBoxSingleCalendarView_Unchecked(sender As Object, e As System.Windows.RoutedEventArgs) Handles CheckBoxSingleCalendarView.Unchecked
		' **** Set CalendarColumns Property to the number of locations so the ****
		' **** dbiCalendarWPF1 shows one calendar column per location ****
		dbiCalendarWPF1.CalendarColumns = dbiCalendarWPF1.Locations.Count
		dbiCalendarWPF1.DateHeaderFontSize = 10.0
	End Sub

	''' <summary>
	''' All three date icons share this handler. It reads the Tag set in AfterUserDrawnDate, so an
	''' icon tagged "Notes" shows "The Notes image was clicked".
	''' </summary>
	Private Sub imgUDDates_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
		Dim clickedImageTag As String
		Dim clickedImage As Image = CType(sender, Image)
		clickedImageTag = CStr(clickedImage.Tag)
		MessageBox.Show("The " & clickedImageTag & " image was clicked", "User Drawn Dates Image", MessageBoxButton.OK)
	End Sub

	''' <summary>
	''' A Hyperlink hosted outside a NavigationWindow or Frame does not navigate by itself.
	''' ProcessStartInfo on .NET Framework uses the shell by default, which opens the URI in the
	''' default handler, and Handled = True stops the event routing further.
	''' </summary>
	Private Sub ProductPageLink_RequestNavigate(sender As Object, e As RequestNavigateEventArgs) Handles ProductPageLink.RequestNavigate
		Process.Start(New System.Diagnostics.ProcessStartInfo(e.Uri.AbsoluteUri))
		e.Handled = True
	End Sub

#End Region ' Calendar View Buttons and Settings

#Region "Load Methods"

	''' <summary>
	''' The rooms are added in order 100 to 400, and their indexes 0 to 3 are what LoadAppointments,
	''' LoadCustomAreas and the column-2 test in AfterUserDrawnDayViewCell depend on. Rooms 200 and
	''' 400 take the calendar's TitleForeground brush as their background with white titles.
	''' TitleForeground must be a SolidColorBrush, or the CType throws.
	''' </summary>
	Private Sub LoadLocations
		Dim bg As SolidColorBrush = CType(dbiCalendarWPF1.TitleForeground, SolidColorBrush)
		Dim fg As New SolidColorBrush(Color.FromArgb(255, 255, 255, 255)) ' White
		Dim l1 As New dbiLocationItem("Meeting Room 100")
		dbiCalendarWPF1.Locations.Add(l1)
		Dim l2 As New dbiLocationItem("Meeting Room 200")
		l2.CalendarBackground = bg
		l2.TitleForeground = fg
		dbiCalendarWPF1.Locations.Add(l2)
		Dim l3 As New dbiLocationItem("Meeting Room 300")
		dbiCalendarWPF1.Locations.Add(l3)
		Dim l4 As New dbiLocationItem("Meeting Room 400")
		l4.CalendarBackground = bg
		l4.TitleForeground = fg
		dbiCalendarWPF1.Locations.Add(l4)
	End Sub

	''' <summary>
	''' The first area is a yellow 12:00–13:00 band marked Daily, with no Location set. The second
	''' is a grey 8:00–12:00 block on Locations(2) for the current Date only. Only that second,
	''' non-daily area can satisfy cellInCustomArea.
	''' </summary>
	Private Sub LoadCustomAreas
		Dim bg As New SolidColorBrush(Color.FromArgb(60, 255, 255, 0)) ' Yellow
		Dim bg2 As New SolidColorBrush(Color.FromArgb(60, 0, 0, 0)) ' Light grey
		' **** Add Custom Areas to dbiCalendarWPF1 ****
		Dim sDate As Date = dbiCalendarWPF1.Date
		Dim el1 As New dbiCustomArea(sDate.AddHours(12), sDate.AddHours(13), bg, False)
		el1.Daily = True
		dbiCalendarWPF1.CustomAreas.Add(el1)
		Dim el2 As New dbiCustomArea(sDate.AddHours(8), sDate.AddHours(12), bg2, True)
		el2.Location = dbiCalendarWPF1.Locations(2)
		dbiCalendarWPF1.CustomAreas.Add(el2)
	End Sub

	''' <summary>
	''' All five meetings fall on the calendar's current day, each in one room, and room 400 (index
	''' 3) gets two. a11 runs from 10:00 to 11:30.
	''' </summary>
	Private Sub LoadAppointments
		Dim sDate As Date = dbiCalendarWPF1.Date
		Dim a1 As New dbiAppointmentItem(sDate.AddHours(8), sDate.AddHours(9), "Weekly Accounting Meeting")
		a1.Locations.Add(dbiCalendarWPF1.Locations(0))
		dbiCalendarWPF1.Appointments.Add(a1)

		Dim a11 As New dbiAppointmentItem(sDate.AddHours(10), sDate.AddHours(11).AddMinutes(30), "Weekly Accounting Meeting")
		a11.Locations.Add(dbiCalendarWPF1.Locations(1))
		dbiCalendarWPF1.Appointments.Add(a11)

		Dim a2 As New dbiAppointmentItem(sDate.AddHours(15).AddMinutes(30), sDate.AddHours(16).AddMinutes(30), "Johnson Industries Project Meeting")
		a2.Locations.Add(dbiCalendarWPF1.Locations(2))
		dbiCalendarWPF1.Appointments.Add(a2)

		Dim a3 As New dbiAppointmentItem(sDate.AddHours(8), sDate.AddHours(9), "Finance Committee Meeting")
		a3.Locations.Add(dbiCalendarWPF1.Locations(3))
		dbiCalendarWPF1.Appointments.Add(a3)

		Dim a4 As New dbiAppointmentItem(sDate.AddHours(14), sDate.AddHours(15), "Social Committee Meeting")
		a4.Locations.Add(dbiCalendarWPF1.Locations(3))
		dbiCalendarWPF1.Appointments.Add(a4)
	End Sub
#End Region ' Load Methods

#Region "Helper Methods"
	''' <summary>
	''' Only non-daily areas whose start date equals cellDate are checked, so cellDate must carry no
	''' time part, as the Today-based Date values here do. The match is half-open: for the
	''' 8:00–12:00 area, a start of 690 minutes matches and 720 does not.
	''' </summary>
	Private Function cellInCustomArea(cellStartTime As Integer, cellDate As Date) As Boolean
		' **** Testing to see if the cell is in the custom area ****
		Dim cInCustomArea As Boolean = False
		For Each ca As dbiCustomArea In dbiCalendarWPF1.CustomAreas
			If ca.Daily = False And ca.Start.Date = cellDate Then
				If cellStartTime >= ca.Start.TimeOfDay.TotalMinutes And cellStartTime < ca.[End].TimeOfDay.TotalMinutes Then
					cInCustomArea = True
					' ****** Found a ca that the cell is in ****
					Exit For
				End If
			End If
		Next
		Return cInCustomArea
	End Function

	''' <summary>
	''' The week runs Monday to Sunday, with Sunday treated as the day before the next week. A
	''' Sunday returns the following Monday; a Wednesday steps back two days; a Monday returns
	''' unchanged. The time of day is kept.
	''' </summary>
	Public Function getFirstMonday(dateInWeek As Date) As Date
		Dim iDate = dateInWeek
		Select Case iDate.DayOfWeek
			Case DayOfWeek.Sunday
				iDate = dateInWeek.AddDays(1)
			Case Else
				Do While iDate.DayOfWeek <> DayOfWeek.Monday
					iDate = iDate.AddDays(-1)
				Loop
		End Select
		Return iDate
	End Function

#End Region '   Helper Methods
End Class
