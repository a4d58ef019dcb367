Imports System.Globalization
Imports Dbi.WPFControl.dbiCalendar
Imports Dbi.WPFControl
Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Xml.Linq
Imports System.Windows.Navigation
Imports System.Diagnostics
Imports System.ComponentModel

Partial Public Class MainWindow
    Inherits Window
    ''' <summary>
    ''' Set once the first Loaded pass has run, so the date selection and demo appointments are not
    ''' added again if WPF raises Loaded a second time, for example when the tab holding the
    ''' calendar is reselected.
    ''' </summary>
    Private appointmentsLoaded As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
    Private Sub dbiCalendarWPF1_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles dbiCalendarWPF1.Loaded
        If Not appointmentsLoaded Then
            ' Date must be set first, because selectAllDays reads it to choose the month to select
            ' from.
            dbiCalendarWPF1.Date = Today()
            selectAllDays(Today().DayOfWeek())

            LoadAppointments()
            appointmentsLoaded = True
        End If
    End Sub
    ''' <summary>
    ''' The three view buttons share this handler and are told apart by their Tag strings, so the
    ''' Tag values in the XAML must match the Case strings exactly; an unmatched Tag falls through
    ''' with day view and a today-to-today range. With no date selected, every range would be
    ''' empty, so the view is left as it is.
    ''' </summary>
    Private Sub buttonView_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ButtonWeekView.Click, ButtonMonthView.Click, buttonDayView.Click
        Dim clickedButton As Button = CType(sender, Button)
        Dim newViewSetting As enumViewType = enumViewType.DayView
        Dim start As DateTime = Today()
        Dim finish As DateTime = Today()
        If dbiCalendarWPF1.SelectedDates.Count = 0 Then Exit Sub
        Select Case clickedButton.Tag
            Case "Day"
                newViewSetting = enumViewType.DayView
                start = dbiCalendarWPF1.SelectedDates.Min
                finish = dbiCalendarWPF1.SelectedDates.Max

                ' Day view only spans the earliest to latest selected date, and the navigation
                ' handler does nothing in day view, so the navigation area is hidden.
                dbiCalendarWPF1.NavigationArea = False
            Case "Week View"
                newViewSetting = enumViewType.WeekView

                ' The week range starts on the Monday of the earliest selected date's week; a
                ' Wednesday steps back two days, while a Sunday moves forward one day.
                start = getFirstMonday(dbiCalendarWPF1.SelectedDates.Min)
                finish = dbiCalendarWPF1.SelectedDates.Max()
                dbiCalendarWPF1.NavigationArea = True
            Case "Month View"
                newViewSetting = enumViewType.MonthView

                ' The month range runs from the 1st of the earliest selected month to the last day
                ' of the latest one; dates on days 5 and 26 of a 30-day month give day 1 to day
                ' 30.
                start = New DateTime(dbiCalendarWPF1.SelectedDates.Min.Year, dbiCalendarWPF1.SelectedDates.Min.Month, 1)
                finish = New DateTime(dbiCalendarWPF1.SelectedDates.Max.Year, dbiCalendarWPF1.SelectedDates.Max.Month, 1).AddMonths(1)
                finish = finish.AddDays(-1)
                dbiCalendarWPF1.NavigationArea = True
        End Select
        updateCalendarView(newViewSetting, start, finish)
    End Sub
    Private Sub ButtonPrint_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ButtonPrint.Click
        Dim p As New CalendarPrint(Me.dbiCalendarWPF1)
        p.ShowDialog()
        ' Printing runs only when the dialog closes with a True result; a cancelled or unset
        ' result skips it.
        If p.DialogResult = True Then
            Me.dbiCalendarWPF1.Print()
        End If
    End Sub
    Private Sub dbiCalendarWPF1_NavigationButtonClick(ByVal sender As System.Object, ByVal e As Dbi.WPFControl.dbiCalendar.NavigationButtonClickEventArgs) Handles dbiCalendarWPF1.NavigationButtonClick
        Dim finish As DateTime = Me.dbiCalendarWPF1.DateEnd
        Dim start As DateTime = Me.dbiCalendarWPF1.DateStart
        Select Case Me.dbiCalendarWPF1.ViewType
            Case enumViewType.DayView
                ' We don't use navigation buttons in Day view.
            Case enumViewType.WeekView
                ' Ends are moved in an order that keeps DateStart no later than DateEnd after each
                ' assignment: going forward the end moves first, going back the start moves first.
                If e.Button = enumNavigationButton.NextButton Then
                    Me.dbiCalendarWPF1.DateEnd = finish.AddDays(7)
                    Me.dbiCalendarWPF1.DateStart = start.AddDays(7)
                Else
                    Me.dbiCalendarWPF1.DateStart = start.AddDays(-7)
                    Me.dbiCalendarWPF1.DateEnd = finish.AddDays(-7)
                End If
            Case enumViewType.MonthView
                If e.Button = enumNavigationButton.NextButton Then
                    ' This assumes DateStart is the 1st of a month, as month view sets it; from
                    ' day 1 of March, the end becomes 30 April and the start becomes 1 April. A
                    ' range covering several months collapses to the single month that follows its
                    ' first month.
                    Me.dbiCalendarWPF1.DateEnd = Me.dbiCalendarWPF1.DateStart.AddMonths(2).AddDays(-1)
                    Me.dbiCalendarWPF1.DateStart = Me.dbiCalendarWPF1.DateStart.AddMonths(1)
                Else
                    Me.dbiCalendarWPF1.DateStart = Me.dbiCalendarWPF1.DateStart.AddMonths(-1)
                    Me.dbiCalendarWPF1.DateEnd = Me.dbiCalendarWPF1.DateStart.AddMonths(1).AddDays(-1)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Handle the BeforeUserDrawnDayHeader event to change the information
    ''' that is displayed in the day column headers for the Day
    ''' View.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e">Contains new day header text that can be edited in the event handler.</param>
    ''' <remarks></remarks>
    Private Sub dbiCalendarWPF1_BeforeUserDrawnDayHeader(ByVal sender As System.Object, ByVal e As Dbi.WPFControl.dbiCalendar.BeforeUserDrawnDayHeaderEventArgs) Handles dbiCalendarWPF1.BeforeUserDrawnDayHeader
        ' The header gets the full weekday name, full month name, two-digit day and four-digit
        ' year, formatted with the current culture.
        e.Text = e.Date.ToString("dddd MMMM dd yyyy")
    End Sub
    Private Sub ButtonDeleteDate_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim clickedButton As Button = CType(sender, Button)
        ' The Tag is bound to the list item, so it holds the date shown in that row.
        Dim dateTarget As DateTime = clickedButton.Tag
        dbiCalendarWPF1.SelectedDates.Remove(dateTarget)   ' can only delete a date from the collection ONCE

        ' Columns are rebuilt from SelectedDates on every switch to day view, so only the live day
        ' view needs its matching column removed now; only the first match is removed, mirroring
        ' the single removal above.
        If dbiCalendarWPF1.ViewType = enumViewType.DayView Then
            Dim allColumns2Delete = From allColumns As dbiColumnType In dbiCalendarWPF1.ColumnTypes
                                    Where allColumns.Date = dateTarget _
                                    Select allColumns

            If allColumns2Delete.Count > 0 Then
                Dim deleteThisOne As dbiColumnType = allColumns2Delete(0)
                dbiCalendarWPF1.ColumnTypes.Remove(deleteThisOne)
            End If
        End If
    End Sub
    Private Sub ProductPageLink_RequestNavigate(ByVal sender As System.Object, ByVal e As System.Windows.Navigation.RequestNavigateEventArgs) Handles ProductPageLink.RequestNavigate
        ' A Hyperlink in a plain Window does not navigate on its own, so the URI is handed to the
        ' shell, and Handled marks the event as dealt with.
        Dim psi As New ProcessStartInfo(e.Uri.AbsoluteUri)
        System.Diagnostics.Process.Start(psi)
        e.Handled = True
    End Sub
    ' Use a method similar to this to import your scheduling data from the source repository.
    Private Sub LoadAppointments()
        ' All three appointments fall on today, which is always among the selected dates because
        ' the selection uses today's weekday within today's month.
        Dim app As dbiAppointmentItem = New dbiAppointmentItem(Date.Today.AddHours(8), Date.Today.AddHours(9), "Appointment 1")
        dbiCalendarWPF1.Appointments.Add(app)

        app = New dbiAppointmentItem(Date.Today.AddHours(10), Date.Today.AddHours(11), "Appointment 2")
        dbiCalendarWPF1.Appointments.Add(app)

        app = New dbiAppointmentItem(Date.Today.AddHours(13), Date.Today.AddHours(14), "Appointment 3")
        dbiCalendarWPF1.Appointments.Add(app)
    End Sub
    Public Function getFirstMonday(ByVal dateInWeek As DateTime) As DateTime
        ' If the only date specified (for week view) is Sunday, make the first date of the week Monday.
        ' Otherwise,move back from the specified date to the previous Monday.
        Dim weekStart As DateTime = dateInWeek
        If weekStart.DayOfWeek() = DayOfWeek.Sunday Then
            weekStart = dateInWeek.AddDays(1)
        Else
            ' The loop takes at most six steps back, and a Monday is returned unchanged.
            Do While weekStart.DayOfWeek() <> DayOfWeek.Monday
                weekStart = weekStart.AddDays(-1)
            Loop
        End If
        Return weekStart
    End Function
    Private Sub updateCalendarView(ByVal viewSetting As enumViewType, ByVal earliestDate As DateTime, ByVal latestDate As DateTime)
        ' In day view these current bounds are kept and reapplied, so the earliest and latest
        ' dates passed in are not used in that case.
        Dim endDate As DateTime = dbiCalendarWPF1.DateEnd()
        Dim startDate As DateTime = dbiCalendarWPF1.DateStart()
        Select Case viewSetting
            Case enumViewType.DayView
                LoadColumnTypes()
                ' The column count matches the number of selected dates, so every column built
                ' just above is shown.
                dbiCalendarWPF1.DayColumns = dbiCalendarWPF1.SelectedDates.Count
            Case enumViewType.WeekView
                ' Applying getFirstMonday again changes nothing when the caller has already passed
                ' a Monday.
                startDate = getFirstMonday(earliestDate)
                endDate = latestDate
            Case enumViewType.MonthView
                startDate = earliestDate
                endDate = latestDate
        End Select

        dbiCalendarWPF1.ViewType = viewSetting
        ' Order is important!  Need to set start and end date according to the CURRENT sort order.
        If (dbiCalendarWPF1.DateEnd < startDate) Then
            ' The new range lies wholly after the current end, so the end moves first; for
            ' example, a current range of days 1–31 followed by a range in the next month.
            dbiCalendarWPF1.DateEnd = endDate
            dbiCalendarWPF1.DateStart = startDate
        Else
            dbiCalendarWPF1.DateStart = startDate
            dbiCalendarWPF1.DateEnd = endDate
        End If
    End Sub
    Private Sub selectAllDays(ByVal dayOfWeek2Select As DayOfWeek)
        ' Every date in the month of the control's Date that falls on the given weekday is
        ' selected, four or five in all; in a 31-day month starting on a Monday, Mondays give days
        ' 1, 8, 15, 22 and 29.
        Dim monthStart As DateTime = New DateTime(dbiCalendarWPF1.Date.Year, dbiCalendarWPF1.Date.Month, 1)
        Dim monthEnd As DateTime = monthStart.AddMonths(1).AddDays(-1)
        Dim stepper As New DateTime(monthStart.Year, monthStart.Month, 1)
        dbiCalendarWPF1.SelectedDates.Clear()
        Do While stepper <= monthEnd
            If stepper.DayOfWeek() = dayOfWeek2Select Then
                dbiCalendarWPF1.SelectedDates.Add(stepper)
            End If
            stepper = stepper.AddDays(1)
        Loop

        ' The view then shows that whole month, which is why the window opens in month view.
        updateCalendarView(enumViewType.MonthView, monthStart, monthEnd)
    End Sub
    Private Sub LoadColumnTypes()

        ' Dynamically create the column types for the calendar.
        ' Load all the information that defines the column into
        ' the dbiCalendarWPF.ColumnTypes list.
        dbiCalendarWPF1.ColumnTypes.Clear()
        ' One column is added per selected date, in the collection's order, after the earlier
        ' columns are cleared so that removed dates leave no stale columns.
        For Each d As DateTime In dbiCalendarWPF1.SelectedDates
            dbiCalendarWPF1.ColumnTypes.Add(d)
        Next
    End Sub
End Class
