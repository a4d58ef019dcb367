Imports Microsoft.VisualBasic
Imports System.Windows.Markup
Imports System.Xml
Imports Dbi.WPFControl.dbiCalendar
Imports dbiCalendarWPFDB
Imports System.IO

Partial Public Class MainWindow


    ''' <summary>
    ''' Created in the constructor and wired to the calendar control; LoadFromDB and Save2DB use it
    ''' to read and write the whole calendar (locations, contacts and appointments) and take back
    ''' any error as an Exception value.
    ''' </summary>
    Private WithEvents myCalendarDB As dbiCalendarWPFDB.dbiCalendarWPFDB
    ''' <summary>
    ''' Passed to the VideoConferenceDetail constructor: editAppointment when an existing
    ''' appointment is opened by double-click or its button, newAppointment when the user selects a
    ''' free time block.
    ''' </summary>
    Public Enum editMode
        editAppointment
        newAppointment
    End Enum

    Private appointmentUnderMouse As dbiAppointmentItem = Nothing

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Must follow InitializeComponent, because dbiCalendarWPF1 only exists once the XAML has
        ' been loaded.
        myCalendarDB = New dbiCalendarWPFDB.dbiCalendarWPFDB(dbiCalendarWPF1, "AppointmentDatabase")
        myCalendarDB.SaveCompleteMessage = True
        myCalendarDB.LoadCompleteMessage = True
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub dbiCalendarWPF1_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles dbiCalendarWPF1.Loaded
        ' WPF can raise Loaded more than once, so setup runs only while the calendar has no
        ' locations yet; otherwise a second Loaded would reload the data and reset the visible
        ' range.
        If dbiCalendarWPF1.Locations.Count = 0 Then

            Dim firstMondOfThisWeek As DateTime = New DateTime
            ' The initial range runs from the Monday of the current week to the Friday four days
            ' later. For example, on a Wednesday it runs from the Monday two days before to the
            ' Friday two days after.
            firstMondOfThisWeek = getFirstMonday(Date.Today)
            dbiCalendarWPF1.DateEnd = firstMondOfThisWeek.AddDays(4)
            dbiCalendarWPF1.DateStart = firstMondOfThisWeek
            dbiCalendarWPF1.Date = firstMondOfThisWeek
            ' The day runs from 360 to 1200 minutes after midnight, that is 6:00 to 20:00.
            ' Time-block positions are treated as minutes as well, as the AddMinutes calls in
            ' AfterTimeBlockSelect show.
            dbiCalendarWPF1.TimeStart = 360
            dbiCalendarWPF1.TimeEnd = 1200

            ' If nothing has been saved yet, demo data is built in code. Otherwise LoadFromDB
            ' reads the store and falls back on the same demo data if that read fails.
            If My.Settings.Item("Save2DB") = False Then
                '"Save2DB" will be set to true once the user chooses to save their appointments (via the menu file | save)
                LoadLocations()
                ' Locations and contacts must be filled before LoadAppointments, because it finds
                ' its hospitals and doctors by city in those collections.
                LoadContacts()
                LoadAppointments()
            Else
                LoadFromDB()
            End If

            ' One column per location, in both the day layout and the calendar layout. The
            ' combined-columns checkbox stays hidden, because Button_Click only shows it in week
            ' and month views.
            dbiCalendarWPF1.DayColumns = dbiCalendarWPF1.Locations.Count
            dbiCalendarWPF1.CalendarColumns = dbiCalendarWPF1.Locations.Count
            checkCalendarColumns.Visibility = Windows.Visibility.Collapsed

        End If
    End Sub

    Private Sub dbiCalendarWPF1_BeforeUserDrawnNavigationArea(ByVal sender As Object, ByVal e As Dbi.WPFControl.dbiCalendar.BeforeUserDrawnNavigationAreaEventArgs) Handles dbiCalendarWPF1.BeforeUserDrawnNavigationArea

        ' Replaces the navigation caption with the visible range, using .NET custom date patterns
        ' (full weekday, full month, two-digit day, four-digit year).
        e.Text = "From " & Format(dbiCalendarWPF1.DateStart, "dddd MMMM dd, yyyy") & " to " & Format(dbiCalendarWPF1.DateEnd, "dddd MMMM dd, yyyy")

    End Sub

    Private Sub dbiCalendarWPF1_NavigationButtonClick(ByVal sender As Object, ByVal e As Dbi.WPFControl.dbiCalendar.NavigationButtonClickEventArgs) Handles dbiCalendarWPF1.NavigationButtonClick

        ' When moving forward, DateEnd is moved before DateStart; when moving back, DateStart is
        ' moved first. This keeps the start from passing the end between the two assignments.
        Select Case dbiCalendarWPF1.ViewType
            Case enumViewType.vwTypeDay
                If e.Button = Dbi.WPFControl.dbiCalendar.enumNavigationButton.nbNext Then
                    dbiCalendarWPF1.DateEnd = dbiCalendarWPF1.DateEnd.AddDays(1)
                    dbiCalendarWPF1.DateStart = dbiCalendarWPF1.DateEnd
                Else
                    dbiCalendarWPF1.DateStart = dbiCalendarWPF1.DateStart.AddDays(-1)
                    dbiCalendarWPF1.DateEnd = dbiCalendarWPF1.DateStart
                End If
            Case enumViewType.vwTypeWeek
                If e.Button = Dbi.WPFControl.dbiCalendar.enumNavigationButton.nbNext Then
                    dbiCalendarWPF1.DateEnd = dbiCalendarWPF1.DateEnd.AddDays(7)
                    dbiCalendarWPF1.DateStart = dbiCalendarWPF1.DateStart.AddDays(7)
                Else
                    dbiCalendarWPF1.DateStart = dbiCalendarWPF1.DateStart.AddDays(-7)
                    dbiCalendarWPF1.DateEnd = dbiCalendarWPF1.DateEnd.AddDays(-7)
                End If
            Case enumViewType.vwTypeMonth
                If e.Button = Dbi.WPFControl.dbiCalendar.enumNavigationButton.nbNext Then
                    ' Month paging is based on DateStart. If the start is the 1st of March, Next
                    ' sets the end to the last day of April (two months on, less one day) and then
                    ' the start to the 1st of April. Previous sets the start to the 1st of
                    ' February and the end to the last day of February.
                    dbiCalendarWPF1.DateEnd = dbiCalendarWPF1.DateStart.AddMonths(2).AddDays(-1)
                    dbiCalendarWPF1.DateStart = dbiCalendarWPF1.DateStart.AddMonths(1)
                Else
                    dbiCalendarWPF1.DateStart = dbiCalendarWPF1.DateStart.AddMonths(-1)
                    dbiCalendarWPF1.DateEnd = dbiCalendarWPF1.DateStart.AddMonths(1).AddDays(-1)
                End If
        End Select

        ' Keeps the focused date on the first visible day. AfterTimeBlockSelect builds new
        ' appointment times from this Date.
        dbiCalendarWPF1.Date = dbiCalendarWPF1.DateStart

    End Sub

    ''' <summary>
    ''' Branches on the button's Name string, so renaming a button in the XAML without changing the
    ''' matching Case silently disables it.
    ''' </summary>
    Private Sub Button_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles calendarByDay.Click, calendarByWeek.Click, calendarByMonth.Click, viewByHospitals.Click, viewByDoctors.Click
        Dim aButton As Button = CType(sender, Button)
        Dim firstMonday As Date

        Select Case aButton.Name
            Case "viewByHospitals"
                dbiCalendarWPF1.AppointmentType = enumAppointmentType.astLocation
            Case "viewByDoctors"
                dbiCalendarWPF1.AppointmentType = enumAppointmentType.astContact
            Case "calendarByDay"
                dbiCalendarWPF1.ViewType = enumViewType.vwTypeDay
                ' Both branches collapse the range to the focused date. The order only matters for
                ' keeping DateStart no later than DateEnd: if the date lies beyond the current
                ' end, the end moves first.
                If dbiCalendarWPF1.Date > dbiCalendarWPF1.DateEnd Then
                    dbiCalendarWPF1.DateEnd = dbiCalendarWPF1.Date
                    dbiCalendarWPF1.DateStart = dbiCalendarWPF1.Date
                Else
                    dbiCalendarWPF1.DateStart = dbiCalendarWPF1.Date
                    dbiCalendarWPF1.DateEnd = dbiCalendarWPF1.Date
                End If
                checkCalendarColumns.Visibility = System.Windows.Visibility.Collapsed
            Case "calendarByWeek"
                dbiCalendarWPF1.ViewType = enumViewType.vwTypeWeek
                ' The week view runs from Monday to Sunday (six days on), while the first load
                ' shows Monday to Friday. A Sunday date maps to the following Monday; see
                ' getFirstMonday.
                firstMonday = getFirstMonday(dbiCalendarWPF1.Date)
                If firstMonday > dbiCalendarWPF1.DateEnd Then
                    dbiCalendarWPF1.DateEnd = firstMonday.AddDays(6)
                    dbiCalendarWPF1.DateStart = firstMonday
                Else
                    dbiCalendarWPF1.DateStart = firstMonday
                    dbiCalendarWPF1.DateEnd = firstMonday.AddDays(6)
                End If
                checkCalendarColumns.Visibility = System.Windows.Visibility.Visible
            Case "calendarByMonth"
                dbiCalendarWPF1.ViewType = enumViewType.vwTypeMonth
                ' Steps back Day-1 days to reach the 1st. On the 17th it adds -17+1 = -16 days.
                ' The end is then one month on, less one day, which is the month's last day.
                Dim day1OfMonth As Date = (dbiCalendarWPF1.Date).AddDays((dbiCalendarWPF1.Date.Day * -1) + 1)
                If day1OfMonth > dbiCalendarWPF1.DateEnd Then
                    dbiCalendarWPF1.DateEnd = day1OfMonth.AddMonths(1).AddDays(-1)
                    dbiCalendarWPF1.DateStart = day1OfMonth
                Else
                    dbiCalendarWPF1.DateStart = day1OfMonth
                    dbiCalendarWPF1.DateEnd = day1OfMonth.AddMonths(1).AddDays(-1)
                End If
                checkCalendarColumns.Visibility = System.Windows.Visibility.Visible
        End Select
    End Sub

    Private Sub saveChanges_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles saveChanges.Click
        Dim save2MyDB As New Save2XML(Me)
        save2MyDB.WindowStartupLocation = WindowStartupLocation.CenterScreen
        ' Opens the save dialog modally and passes this window to it. Execution stays here until
        ' the dialog closes.
        save2MyDB.ShowDialog()
    End Sub

    Private Sub dbiCalendarWPF1_AppointmentClick(ByVal sender As Object, ByVal e As Dbi.WPFControl.dbiCalendar.AppointmentClickEventArgs) Handles dbiCalendarWPF1.AppointmentClick
        ' Only a left-button double-click opens the editor. Single clicks are left to the control
        ' for selecting and dragging.
        If e.Button = Windows.Input.MouseButton.Left Then
            If e.MouseEvent.ClickCount = 2 Then
                ' Clears the selection, moves keyboard focus to the day button and releases the
                ' control's mouse state before the modal dialog takes over input.
                dbiCalendarWPF1.UnSelectAppointments(True)
                calendarByDay.Focus()
                dbiCalendarWPF1.ReleaseMouse()
                Dim newApp As New VideoConferenceDetail(editMode.editAppointment)
                ' The dialog receives the clicked appointment itself as its DataContext, plus the
                ' calendar's own contact, location and appointment collections as references, so
                ' anything it changes in them changes the calendar directly.
                newApp.DataContext = e.Appointment
                newApp.calendarContacts = dbiCalendarWPF1.Contacts
                newApp.calendarLocations = dbiCalendarWPF1.Locations
                newApp.allAppointments = dbiCalendarWPF1.Appointments
                newApp.ShowDialog()
            End If
        End If
    End Sub

    Private Sub dbiCalendarWPF1_AppButtonClick(ByVal sender As Object, ByVal e As Dbi.WPFControl.dbiCalendar.AppButtonClickEventArgs) Handles dbiCalendarWPF1.AppButtonClick
        dbiCalendarWPF1.UnSelectAppointments(True)
        calendarByDay.Focus()
        dbiCalendarWPF1.ReleaseMouse()
        ' Follows the same steps as the double-click path, but this dialog is also centred on
        ' screen.
        Dim newApp As New VideoConferenceDetail(editMode.editAppointment)
        newApp.DataContext = e.Appointment
        newApp.calendarContacts = dbiCalendarWPF1.Contacts
        newApp.calendarLocations = dbiCalendarWPF1.Locations
        newApp.allAppointments = dbiCalendarWPF1.Appointments
        newApp.WindowStartupLocation = WindowStartupLocation.CenterScreen
        newApp.ShowDialog()
    End Sub

    Private Sub dbiCalendarWPF1_AfterTimeBlockSelect(ByVal sender As Object, ByVal e As Dbi.WPFControl.dbiCalendar.AfterTimeBlockSelectEventArgs) Handles dbiCalendarWPF1.AfterTimeBlockSelect
        ' Start and End are minutes after midnight, so a 9:00 to 10:00 selection gives 600 - 540 =
        ' 60 and opens the editor. A selection of 30 minutes or less is ignored.
        If e.End - e.Start > 30 Then

            Dim beginDatTime As DateTime = dbiCalendarWPF1.Date.AddMinutes(e.Start)
            Dim endDateTime As DateTime = dbiCalendarWPF1.Date.AddMinutes(e.End)
            Dim newApp As New dbiAppointmentItem(beginDatTime, endDateTime)
            Dim newContact As dbiContactItem = Nothing
            Dim newLocation As dbiLocationItem = Nothing

            Select Case dbiCalendarWPF1.AppointmentType

                Case enumAppointmentType.astContact
                    ' Columns are 1-based and the collections are 0-based. In the doctor layout
                    ' the selected doctor is paired with the hospital in the same city; in the
                    ' hospital layout the hospital is paired with the doctor in its city.
                    newContact = dbiCalendarWPF1.Contacts(e.Column - 1)
                    newLocation = getLocation(newContact.City, dbiCalendarWPF1.Locations)

                Case enumAppointmentType.astLocation
                    newLocation = dbiCalendarWPF1.Locations(e.Column - 1)
                    newContact = getDoctor(newLocation.City)

            End Select

            ' The new item starts with one hospital and one doctor. The code here does not add it
            ' to Appointments; the dialog gets that collection through allAppointments.
            newApp.Locations.Add(newLocation)
            newApp.Contacts.Add(newContact)
            Dim newApptConf As New VideoConferenceDetail(editMode.newAppointment)
            newApptConf.DataContext = newApp
            newApptConf.calendarContacts = dbiCalendarWPF1.Contacts
            newApptConf.calendarLocations = dbiCalendarWPF1.Locations
            newApptConf.allAppointments = dbiCalendarWPF1.Appointments
            newApptConf.WindowStartupLocation = WindowStartupLocation.CenterScreen
            newApptConf.ShowDialog()
            ' Runs after the modal dialog closes, so the selected block is cleared whether or not
            ' an appointment was created.
            dbiCalendarWPF1.UnSelectAppointments(True)
            dbiCalendarWPF1.ReleaseMouse()

        End If
    End Sub

    Private Sub dbiCalendarWPF1_AfterAppointmentChange(ByVal sender As Object, ByVal e As Dbi.WPFControl.dbiCalendar.AfterAppointmentChangeEventArgs) Handles dbiCalendarWPF1.AfterAppointmentChange
        ' Only day-view changes are processed. When an appointment is dragged from one column to
        ' another, this keeps each doctor paired with the hospital in their city.
        If dbiCalendarWPF1.ViewType = enumViewType.vwTypeDay Then
            Select Case dbiCalendarWPF1.AppointmentType
                Case enumAppointmentType.astContact
                    ' True returns the contact that left the appointment; False returns the one
                    ' that joined. If Granger and Smith share an appointment and it is dragged
                    ' from Smith's column to Williams's, New York is removed from its locations
                    ' and Washington is added.
                    Dim originalContact As dbiContactItem = compareContacts(e.OriginalAppointment.Contacts, e.Appointment.Contacts, True)
                    If Not originalContact Is Nothing Then
                        Dim updateLocation As dbiLocationItem = getLocation(originalContact.City, dbiCalendarWPF1.Locations)
                        e.Appointment.Locations.Remove(updateLocation)
                        Dim newContact As dbiContactItem = compareContacts(e.OriginalAppointment.Contacts, e.Appointment.Contacts, False)
                        ' No contact joins when the appointment was dragged onto a doctor already on
                        ' it, whose hospital it already has.
                        If Not newContact Is Nothing Then e.Appointment.Locations.Add(getLocation(newContact.City, dbiCalendarWPF1.Locations))
                    End If
                Case enumAppointmentType.astLocation

                    ' Mirror of the doctor case: the doctor in the departed hospital's city is
                    ' removed, and the doctor in the new hospital's city is added.
                    Dim originalLocation As dbiLocationItem = compareLocations(e.OriginalAppointment.Locations, e.Appointment.Locations, True)
                    If Not originalLocation Is Nothing Then
                        Dim updateContact As dbiContactItem = getDoctor(originalLocation.City)
                        e.Appointment.Contacts.Remove(updateContact)
                        Dim newLocation As dbiLocationItem = compareLocations(e.OriginalAppointment.Locations, e.Appointment.Locations, False)
                        If Not newLocation Is Nothing Then e.Appointment.Contacts.Add(getDoctor(newLocation.City))
                    End If

            End Select
        End If
    End Sub

    Private Sub dbiCalendarWPF1_BeforeUserDrawnAppointment(ByVal sender As Object, ByVal e As Dbi.WPFControl.dbiCalendar.BeforeUserDrawnAppointmentEventArgs) Handles dbiCalendarWPF1.BeforeUserDrawnAppointment
        ' Custom text only in day view, and only for appointments over 30 minutes, which are tall
        ' enough for two lines.
        If dbiCalendarWPF1.ViewType = enumViewType.vwTypeDay Then
            Dim appTimeDuration As TimeSpan = e.Appointment.End.Subtract(e.Appointment.Start)
            'Determine if there's enough room on the screen to display the doctors 
            'names and cities or hosp titles.  If so display them.
            If appTimeDuration.TotalMinutes > 30 Then
                Dim appTitle As String = ""

                ' The doctor layout shows the appointment's hospital cities, and the hospital
                ' layout shows its doctors' titles. Each entry is followed by ", ".
                Select Case dbiCalendarWPF1.AppointmentType
                    Case enumAppointmentType.astContact
                        For Each location As dbiLocationItem In e.Appointment.Locations
                            appTitle = appTitle & location.City & ", "
                        Next

                    Case enumAppointmentType.astLocation
                        For Each contact As dbiContactItem In e.Appointment.Contacts
                            appTitle = appTitle & contact.Title.Trim & ", "
                        Next

                End Select
                ' Drops the trailing ", ". For example, "Miami, New York, " becomes "Miami, New
                ' York". The length check skips Remove when nothing was appended, because an empty
                ' string would give Remove a negative index.
                If appTitle.Length > 2 Then appTitle = appTitle.Remove(appTitle.Length - 2)
                e.Text = appTitle & vbCrLf & e.Appointment.Text
            End If

        End If
    End Sub


    Private Sub checkCalendarColumns_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles checkCalendarColumns.Checked
        ' Checked merges everything into one calendar column; unchecked restores one column per
        ' location.
        dbiCalendarWPF1.CalendarColumns = 1
    End Sub

    Private Sub checkCalendarColumns_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles checkCalendarColumns.Unchecked
        dbiCalendarWPF1.CalendarColumns = dbiCalendarWPF1.Locations.Count
    End Sub

    Private Sub ProductPageLink_RequestNavigate(ByVal sender As Object, ByVal e As System.Windows.Navigation.RequestNavigateEventArgs) Handles ProductPageLink.RequestNavigate
        ' Opens the link's address through the shell. Handled stops the Hyperlink from navigating
        ' as well.
        System.Diagnostics.Process.Start(New ProcessStartInfo(e.Uri.AbsoluteUri))
        e.Handled = True
    End Sub

    Public Sub LoadLocations()

        ' One semi-transparent black background brush (alpha 60) and one opaque white text brush
        ' are shared by the second and fourth items, so alternate columns are shaded.
        Dim transBkgrnd As New Windows.Media.SolidColorBrush(Windows.Media.Color.FromArgb(60, 0, 0, 0))
        Dim transText As New Windows.Media.SolidColorBrush(Windows.Media.Color.FromArgb(255, 255, 255, 255))

        'For this demo, load 4 Locations.
        Dim loc1 As New dbiLocationItem
        ' City is the key that getLocation, getDoctor and the pairing code match on, so each demo
        ' hospital has a city that exactly one demo doctor also has.
        loc1.Title = "Mercy Hospital"
        loc1.City = "New York"
        loc1.State = "New York"
        loc1.EntryID = "Mercy"

        Dim loc2 As New dbiLocationItem
        loc2.Title = "Washington General Hospital"
        loc2.City = "Washington"
        loc2.State = "D.C."
        loc2.EntryID = "WashingtonGeneral"
        loc2.CalendarBackground = transBkgrnd
        loc2.TitleForeground = transText

        Dim loc3 As New dbiLocationItem
        loc3.Title = "Sacred Heart Hospital"
        loc3.City = "Seattle"
        loc3.State = "Washington"
        loc3.EntryID = "SacredHeart"

        Dim loc4 As New dbiLocationItem
        loc4.Title = "Miami Medical Center"
        loc4.City = "Miami"
        loc4.State = "Florida"
        loc4.EntryID = "MiamiMedical"
        loc4.CalendarBackground = transBkgrnd
        loc4.TitleForeground = transText

        'Populate Locations collection.
        dbiCalendarWPF1.Locations.Clear()
        ' Clears first, so calling this again, as LoadFromDB does after a failed read, replaces
        ' the locations instead of duplicating them.
        dbiCalendarWPF1.Locations.Add(loc1)
        dbiCalendarWPF1.Locations.Add(loc2)
        dbiCalendarWPF1.Locations.Add(loc3)
        dbiCalendarWPF1.Locations.Add(loc4)

    End Sub

    Public Sub LoadContacts()

        Dim transBkgrnd As New Windows.Media.SolidColorBrush(Windows.Media.Color.FromArgb(60, 0, 0, 0))
        Dim transText As New Windows.Media.SolidColorBrush(Windows.Media.Color.FromArgb(255, 255, 255, 255))

        'For this demo, load 4 Contacts for 4 Locations.
        Dim contact1 As New dbiContactItem
        ' Each doctor's City matches one hospital from LoadLocations, and that match is what pairs
        ' them throughout this window.
        contact1.FirstName = "Alex"
        contact1.LastName = "Smith"
        contact1.Title = "Dr. " & contact1.FirstName & " " & contact1.LastName
        contact1.CompanyName = "Mercy Hospital"
        contact1.City = "New York"
        contact1.State = "New York"
        contact1.EntryID = "AlexSmith"

        Dim contact2 As New dbiContactItem
        contact2.FirstName = "Margery"
        contact2.LastName = "Williams"
        contact2.Title = "Dr." & contact2.FirstName & " " & contact2.LastName
        contact2.CompanyName = "Washington General Hospital"
        contact2.City = "Washington"
        contact2.State = "D.C."
        contact2.EntryID = "MargeryWilliams"
        contact2.CalendarBackground = transBkgrnd
        contact2.TitleForeground = transText

        Dim contact3 As New dbiContactItem
        contact3.FirstName = "Simon"
        contact3.LastName = "Traverse"
        contact3.Title = "Dr." & contact3.FirstName & " " & contact3.LastName
        contact3.CompanyName = "Sacred Heart Hospital"
        contact3.City = "Seattle"
        contact3.State = "Washington"
        contact3.EntryID = "SimonTraverse"

        Dim contact4 As New dbiContactItem
        contact4.FirstName = "Kathleen"
        contact4.LastName = "Granger"
        contact4.Title = "Dr." & contact4.FirstName & " " & contact4.LastName
        contact4.CompanyName = "Miami Medical Center"
        contact4.City = "Miami"
        contact4.State = "Florida"
        contact4.EntryID = "KathleenGranger"
        contact4.CalendarBackground = transBkgrnd
        contact4.TitleForeground = transText

        'Populate Contacts collection.
        dbiCalendarWPF1.Contacts.Clear()
        ' Clearing first makes repeated calls idempotent, as with locations.
        dbiCalendarWPF1.Contacts.Add(contact1)
        dbiCalendarWPF1.Contacts.Add(contact2)
        dbiCalendarWPF1.Contacts.Add(contact3)
        dbiCalendarWPF1.Contacts.Add(contact4)

    End Sub

    Public Sub LoadAppointments()

        'Load 1 pre-scheduled video conference that takes place between Dr. (Kathleen) Granger who's located in Miami
        'and Dr. (Alex) Smith who's located in New York.
        Dim appointment1 As New dbiAppointmentItem
        ' Times come from DateStart, so the appointment lands at 9:00 to 10:00 on the first
        ' visible day. DateStart must already be set before this is called.
        appointment1.Start = dbiCalendarWPF1.DateStart.AddHours(9)
        appointment1.End = dbiCalendarWPF1.DateStart.AddHours(10)
        ' One conference holds two hospital and doctor pairs, looked up by city, so LoadLocations
        ' and LoadContacts must already have run.
        appointment1.Locations.Add(getLocation("Miami", dbiCalendarWPF1.Locations))
        appointment1.Contacts.Add(getDoctor("Miami"))
        appointment1.Locations.Add(getLocation("New York", dbiCalendarWPF1.Locations))
        appointment1.Contacts.Add(getDoctor("New York"))
        appointment1.Text = "Post Operative Follow Up Review"

        'Populate Appointments collection (Note:  This collection is only filled with pre-scheduled video conferences 
        'when it's the first time the application is executed)
        dbiCalendarWPF1.Appointments.Clear()
        ' Replaces any existing appointments with the single demo appointment.
        dbiCalendarWPF1.Appointments.Add(appointment1)

    End Sub

    ''' <summary>
    ''' Shared, because the collection is passed in. It returns the first location in collection
    ''' order whose City equals the argument, or Nothing if none match.
    ''' </summary>
    Public Shared Function getLocation(ByVal city2Get As String, ByVal locations2Use As dbiLocationItemCollection) As dbiLocationItem

        Dim foundLocation = From allLocations In locations2Use Where allLocations.City = city2Get _
                    Select allLocations

        If foundLocation.Count > 0 Then
            Return foundLocation(0)
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Same lookup as getLocation, but against the calendar's own Contacts. It returns the first
    ''' doctor in that city, or Nothing.
    ''' </summary>
    Public Function getDoctor(ByVal city2Get As String) As dbiContactItem

        Dim foundDoctor = From allDoctors In dbiCalendarWPF1.Contacts Where allDoctors.City = city2Get _
                    Select allDoctors

        If foundDoctor.Count > 0 Then
            Return foundDoctor(0)
        Else
            Return Nothing
        End If

    End Function

    Public Function getFirstMonday(ByVal dateInWeek As Date) As DateTime

        ' Monday returns itself and other days walk back to their Monday. Sunday first moves
        ' forward one day, so it returns the following Monday: a Saturday goes back five days, but
        ' a Sunday goes forward one. Any time of day on the input is kept.
        getFirstMonday = dateInWeek
        If getFirstMonday.DayOfWeek = DayOfWeek.Sunday Then
            getFirstMonday = dateInWeek.AddDays(1)
        End If
        While (getFirstMonday.DayOfWeek <> DayOfWeek.Monday)
            getFirstMonday = getFirstMonday.AddDays(-1)
        End While

    End Function

    ''' <summary>
    ''' With returnOriginalContact True, it returns the first contact that was present before the
    ''' change but absent after it (the one removed). With False, it returns the first one that is
    ''' present only after the change (the one added). If no contact differs, it returns Nothing.
    ''' </summary>
    Public Function compareContacts(ByVal contactsB4Change As dbiContactItemCollection, _
                                    ByVal contactsAftRChange As dbiContactItemCollection, _
                                    ByVal returnOriginalContact As Boolean) As dbiContactItem

        Dim foundContact As dbiContactItem = Nothing

        If returnOriginalContact Then
            For Each contact In contactsB4Change
                If contactsAftRChange.Contains(contact) = False Then
                    foundContact = contact
                    Exit For
                End If
            Next
        Else
            For Each contact In contactsAftRChange
                If contactsB4Change.Contains(contact) = False Then
                    foundContact = contact
                    Exit For
                End If
            Next
        End If
        Return foundContact
    End Function

    Public Function compareLocations(ByVal locationsB4Change As dbiLocationItemCollection, _
                                     ByVal locationsAftRChange As dbiLocationItemCollection, _
                                     ByVal returnOriginalLocation As Boolean) As dbiLocationItem

        ' Same logic as compareContacts, for locations: True gives the first location dropped by
        ' the change, False the first location gained.
        Dim foundLocation As dbiLocationItem = Nothing

        If returnOriginalLocation Then

            For Each location In locationsB4Change
                If locationsAftRChange.Contains(location) = False Then
                    foundLocation = location
                    Exit For
                End If
            Next

        Else

            For Each location In locationsAftRChange
                If locationsB4Change.Contains(location) = False Then
                    foundLocation = location
                    Exit For
                End If
            Next

        End If

        Return foundLocation

    End Function

    Public Sub LoadFromDB()

        Dim appointment As dbiAppointmentItem
        'The sequence of importing matters. In order for the Appointments to show up, the two XML's imported
        'which dictate the Locations and the Contacts have be imported first.
        Dim saveLoadException As Exception = myCalendarDB.LoadAllFromXMLDB()

        ' The store reports failure by returning an Exception rather than throwing. On failure the
        ' user is told, and the demo data replaces whatever was partly loaded.
        If Not saveLoadException Is Nothing Then
            System.Windows.MessageBox.Show(saveLoadException.Message & _
                                           vbCrLf & vbCrLf & _
                                           "Loading demo data.")
            LoadLocations()
            LoadContacts()
            LoadAppointments()
        End If

        'Set the first screen that displays to the first appointment in the File.
        Dim firstAppointmentDate As Date = Today
        ' Starts from today and moves back to any appointment that starts on an earlier day. If
        ' all appointments are today or later, today is used. With appointments three days ago and
        ' tomorrow, the view opens three days ago.
        For Each appointment In dbiCalendarWPF1.Appointments
            If appointment.Start.Date < firstAppointmentDate Then firstAppointmentDate = appointment.Start.Date
        Next

        dbiCalendarWPF1.ViewType = enumViewType.vwTypeDay
        ' Always switches to day view on the chosen date. As in Button_Click, the end is moved
        ' first when the target lies beyond it, so the start never passes the end.
        If dbiCalendarWPF1.DateEnd < firstAppointmentDate Then
            dbiCalendarWPF1.DateEnd = firstAppointmentDate
            dbiCalendarWPF1.DateStart = firstAppointmentDate
        Else
            dbiCalendarWPF1.DateStart = firstAppointmentDate
            dbiCalendarWPF1.DateEnd = firstAppointmentDate
        End If
        dbiCalendarWPF1.Date = firstAppointmentDate

    End Sub

    Public Sub Save2DB()

        Dim saveWithErrorMessage As Exception = Nothing
        ' Returns an Exception on failure instead of throwing it.
        saveWithErrorMessage = myCalendarDB.SaveAll2XMLDB()

        If Not saveWithErrorMessage Is Nothing Then
            System.Windows.MessageBox.Show(saveWithErrorMessage.Message)
        Else
            'Set Save2DB equal to "true" to indicate to the program that
            'Appointments have been saved to the DB and should be taken from there on 
            'subsequent loading of the program.
            My.Settings.Item("Save2DB") = True
            ' Persists the flag only after a successful save, so the next Loaded reads from the
            ' store. After a failed save, the next start still loads demo data.
            My.Settings.Save()
        End If

    End Sub


End Class
