Imports System
Imports Dbi.WPFControl.dbiCalendar
Imports System.Windows.Controls.WebBrowser
Imports System.Diagnostics
Imports System.Windows.Navigation
Imports System.Windows.Input
Partial Public Class MainWindow
    Private _headerPaint As Integer = 1

    Private Sub Window_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded
        cmbAppMargin.Items.Add("0")
        cmbAppMargin.Items.Add("2")
        cmbAppMargin.Items.Add("4")
        cmbAppMargin.Items.Add("6")
        cmbAppMargin.Items.Add("8")
        cmbAppMargin.SelectedIndex = 0
    End Sub

    Private Sub dbiCalendarWPF1_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles dbiCalendarWPF1.Loaded
        ' Loaded can be raised more than once, for example when the tab holding the calendar is
        ' selected again, so the empty-collection check keeps the sample data from being added a
        ' second time.
        If dbiCalendarWPF1.Appointments.Count = 0 Then
            ' DateEnd, DateStart and Date are all set to the same midnight value, which gives a
            ' one-day range that matches the Day view chosen below.
            dbiCalendarWPF1.DateEnd = Today.Date
            dbiCalendarWPF1.DateStart = Today.Date
            dbiCalendarWPF1.Date = Today.Date
            ' Locations, contacts, tasks and images must be loaded before LoadAppointments,
            ' because it reads Locations(1), Locations(2), Contacts(0), Contacts(3), Tasks(0) and
            ' Tasks(2), and it assigns image indexes 0 to 2.
            LoadLocations()
            LoadContacts()
            LoadTasks()
            LoadImages()
            LoadAppointments()
            dbiCalendarWPF1.ViewType = enumViewType.Day
            dbiCalendarWPF1.AddAppointmentPrompt = False
            ' Each IsChecked = True raises that check box's Checked handler, so the calendar
            ' options are applied by those handlers rather than set here.
            CheckBoxContextMenus.IsChecked = True
            ' Checking the images box runs chkAppImages_Checked, which reassigns the images on
            ' every appointment: the second sample appointment's Image1 goes from 1 to 0.
            chkAppImages.IsChecked = True
            chkAppButtons.IsChecked = True
            chkAppInfoLocation.IsChecked = True
            chkAppShadows.IsChecked = True
            chkTaskBar.IsChecked = True
        End If
    End Sub

    Private Sub dbiCalendarWPF1_BeforeUserDrawnDayHeader(ByVal sender As Object, ByVal e As BeforeUserDrawnDayHeaderEventArgs) Handles dbiCalendarWPF1.BeforeUserDrawnDayHeader
        ' Only headers that have a location attached are changed.
        If Not e.Location Is Nothing Then
            ' The text is replaced only when it still equals the location's title, so any other
            ' header text is left alone; "Location 2" becomes "Room 200 - 2nd Floor, Building
            ' 2000".
            If e.Text = e.Location.Title Then e.Text = e.Location.Address2 & " - " & e.Location.Address
        End If
    End Sub

    Private Sub dbiCalendarWPF1_AppointmentClick(ByVal sender As Object, ByVal e As AppointmentClickEventArgs) Handles dbiCalendarWPF1.AppointmentClick
        ' Only a left-button double click opens the detail dialog; single clicks and other buttons
        ' fall through without effect.
        If e.Button = MouseButton.Left Then 'Left click
            If e.MouseEvent.ClickCount = 2 Then 'double click
                Dim dlg As New appointmentDetail
                ' The dialog binds to the clicked appointment and is handed the calendar's own
                ' collections, so it can offer every contact, location, task and appointment as a
                ' choice.
                dlg.DataContext = e.Appointment
                dlg.allAppointments = dbiCalendarWPF1.Appointments
                dlg.allContacts = dbiCalendarWPF1.Contacts
                dlg.allLocations = dbiCalendarWPF1.Locations
                dlg.allTasks = dbiCalendarWPF1.Tasks
                ' The Images tab in the dialog follows the appointment-images check box; IsChecked
                ' is a nullable Boolean converted here.
                dlg.tabItemImages.IsEnabled = chkAppImages.IsChecked
                ' Selection is cleared and mouse capture released before the modal dialog opens,
                ' so the calendar is not left holding the mouse while the dialog needs input.
                Me.dbiCalendarWPF1.UnSelectAppointments(True)
                Me.dbiCalendarWPF1.ReleaseMouse()
                dlg.ShowDialog()
                ' The calendar is repainted after the dialog closes, so edits made in the dialog
                ' show at once.
                Me.dbiCalendarWPF1.InvalidateVisual()
            End If
        End If

    End Sub

    Private Sub dbiCalendarWPF1_AppButtonClick(ByVal sender As System.Object, ByVal e As Dbi.WPFControl.dbiCalendar.AppButtonClickEventArgs) Handles dbiCalendarWPF1.AppButtonClick
        MessageBox.Show("The appointment's button click event has been fired!" & System.Environment.NewLine & System.Environment.NewLine _
                     & "Allows for custom coding of appointment button click event.", "Appointment Button Click", MessageBoxButton.OK)

    End Sub

    Private Sub dbiCalendarWPF1_BeforePaintTitle(ByVal sender As Object, ByVal e As BeforePaintTitleEventArgs) Handles dbiCalendarWPF1.BeforePaintTitle
        ' In Locations mode the title uses the same "Address2 - Address" format as the day headers
        ' and the appointments' Location text.
        If dbiCalendarWPF1.AppointmentType = enumAppointmentType.Locations Then
            e.Text = e.Location.Address2 & " - " & e.Location.Address
        End If
    End Sub

    Private Sub dbiCalendarWPF1_BeforeContextMenuAppointmentChange(ByVal sender As Object, ByVal e As BeforeContextMenuAppointmentChangeEventArgs) Handles dbiCalendarWPF1.BeforeContextMenuAppointmentChange
        ' Moving an appointment to the all-day area through the context menu is refused by setting
        ' AllowChange to False.
        If e.AllDayEvent Then
            MessageBox.Show("All Day Events are not supported in this demo.")
            e.AllowChange = False
        End If
        ' When the menu picks a contact other than the appointment's first one, that first entry
        ' is removed; the next two lines do the same for locations and tasks. An appointment with
        ' none of that kind has nothing to remove.
        If Not e.Contact Is Nothing AndAlso e.Appointment.Contacts.Count > 0 AndAlso Not e.Appointment.Contacts(0) Is e.Contact Then e.Appointment.Contacts.RemoveAt(0)
        If Not e.Location Is Nothing AndAlso e.Appointment.Locations.Count > 0 AndAlso Not e.Appointment.Locations(0) Is e.Location Then e.Appointment.Locations.RemoveAt(0)
        If Not e.Task Is Nothing AndAlso e.Appointment.Tasks.Count > 0 AndAlso Not e.Appointment.Tasks(0) Is e.Task Then e.Appointment.Tasks.RemoveAt(0)
    End Sub
    Private Sub dbiCalendarWPF1_AfterContextMenuAppointmentChange(ByVal sender As Object, ByVal e As AfterContextMenuAppointmentChangeEventArgs) Handles dbiCalendarWPF1.AfterContextMenuAppointmentChange
        ' The Location text is rebuilt from the first location after every menu change, in the
        ' format LoadAppointments uses, so the displayed text follows the new location. An
        ' appointment without a location keeps its text.
        If e.Appointment.Locations.Count > 0 Then e.Appointment.Location = e.Appointment.Locations(0).Address2 & " - " & e.Appointment.Locations(0).Address
    End Sub
    Private Sub dbiCalendarWPF1_ViewTypeChanged(ByVal sender As System.Object, ByVal e As Dbi.WPFControl.dbiCalendar.ViewTypeChangedEventArgs) Handles dbiCalendarWPF1.ViewTypeChanged
        Select Case e.ViewType
            Case enumViewType.Day
                ' Date and the range bounds are assigned in an order that keeps DateStart no later
                ' than DateEnd between the two assignments: the end is moved first when the new
                ' date lies past the current end, otherwise the start is moved first.
                If dbiCalendarWPF1.Date > dbiCalendarWPF1.DateEnd Then
                    dbiCalendarWPF1.DateEnd = dbiCalendarWPF1.Date
                    dbiCalendarWPF1.DateStart = dbiCalendarWPF1.Date
                Else
                    dbiCalendarWPF1.DateStart = dbiCalendarWPF1.Date
                    dbiCalendarWPF1.DateEnd = dbiCalendarWPF1.Date
                End If
            Case enumViewType.Week
                ' The week runs from getFirstMonday through six days later; for Wednesday the
                ' 10th, that is Monday the 8th to Sunday the 14th.
                Dim dtFirstMonday As Date = getFirstMonday(dbiCalendarWPF1.Date)
                If dtFirstMonday > dbiCalendarWPF1.DateEnd Then
                    dbiCalendarWPF1.DateEnd = dtFirstMonday.AddDays(6)
                    dbiCalendarWPF1.DateStart = dtFirstMonday
                Else
                    dbiCalendarWPF1.DateStart = dtFirstMonday
                    dbiCalendarWPF1.DateEnd = dtFirstMonday.AddDays(6)
                End If
            Case enumViewType.Month
                ' Subtracting Day - 1 days gives the first of the month: for the 17th,
                ' AddDays(-16) gives the 1st.
                Dim dtFirstDay As Date = dbiCalendarWPF1.Date.AddDays(dbiCalendarWPF1.Date.Day * -1 + 1)
                If dtFirstDay > dbiCalendarWPF1.DateEnd Then
                    ' One month on, minus one day, gives the month's last day; a start of March 1
                    ' gives March 31.
                    dbiCalendarWPF1.DateEnd = dtFirstDay.AddMonths(1).AddDays(-1)
                    dbiCalendarWPF1.DateStart = dtFirstDay
                Else
                    dbiCalendarWPF1.DateStart = dtFirstDay
                    dbiCalendarWPF1.DateEnd = dtFirstDay.AddMonths(1).AddDays(-1)
                End If
        End Select

    End Sub

    Private Sub dbiCalendarWPF1_AppointmentTypeChanged(ByVal sender As System.Object, ByVal e As Dbi.WPFControl.dbiCalendar.AppointmentTypeChangedEventArgs) Handles dbiCalendarWPF1.AppointmentTypeChanged
        Select Case e.AppointmentType
            Case enumAppointmentType.AppointmentsOnly
                ' Day columns are one per item of the chosen kind: with the sample data that is 7
                ' for contacts, and 4 each for locations and tasks.
                dbiCalendarWPF1.DayColumns = 1
            Case enumAppointmentType.Contacts
                dbiCalendarWPF1.DayColumns = dbiCalendarWPF1.Contacts.Count
            Case enumAppointmentType.Locations
                dbiCalendarWPF1.DayColumns = dbiCalendarWPF1.Locations.Count
            Case enumAppointmentType.Tasks
                dbiCalendarWPF1.DayColumns = dbiCalendarWPF1.Tasks.Count
        End Select
    End Sub

    Private Sub dbiCalendarWPF1_GroupTypeChanged(ByVal sender As System.Object, ByVal e As Dbi.WPFControl.dbiCalendar.GroupTypeChangedEventArgs) Handles dbiCalendarWPF1.GroupTypeChanged
        ' Group types not listed here leave DayColumns unchanged.
        Select Case e.GroupType
            Case enumGroupType.Contacts
                dbiCalendarWPF1.DayColumns = dbiCalendarWPF1.Contacts.Count
            Case enumGroupType.Locations
                dbiCalendarWPF1.DayColumns = dbiCalendarWPF1.Locations.Count
            Case enumGroupType.Tasks
                dbiCalendarWPF1.DayColumns = dbiCalendarWPF1.Tasks.Count
        End Select
    End Sub

    Private Sub CheckBoxContextMenus_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles CheckBoxContextMenus.Checked
        dbiCalendarWPF1.ContextMenus = True
    End Sub

    Private Sub CheckBoxContextMenus_Unchecked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles CheckBoxContextMenus.Unchecked
        dbiCalendarWPF1.ContextMenus = False
        ' The control's own ContextMenu property is also cleared, so a menu it has already set up
        ' no longer opens.
        dbiCalendarWPF1.ContextMenu = Nothing
    End Sub

    Private Sub chkAppShadows_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles chkAppShadows.Checked
        dbiCalendarWPF1.AppointmentShadows = True
    End Sub

    Private Sub chkAppShadows_Unchecked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles chkAppShadows.Unchecked
        dbiCalendarWPF1.AppointmentShadows = False
    End Sub

    Private Sub chkTaskBar_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles chkTaskBar.Checked
        ' The task bar is shown by giving it a width of 5 and hidden by setting its width to 0.
        dbiCalendarWPF1.TaskBarWidth = 5
    End Sub

    Private Sub chkTaskBar_Unchecked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles chkTaskBar.Unchecked
        dbiCalendarWPF1.TaskBarWidth = 0
    End Sub

    Private Sub chkAppButtons_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles chkAppButtons.Checked
        Me.dbiCalendarWPF1.AppButton = True
    End Sub

    Private Sub chkAppButtons_Unchecked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles chkAppButtons.Unchecked
        Me.dbiCalendarWPF1.AppButton = False
    End Sub

    Private Sub chkAppInfoLocation_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles chkAppInfoLocation.Checked
        Me.dbiCalendarWPF1.AppInfoDisplayLocation = True
    End Sub

    Private Sub chkAppInfoLocation_Unchecked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles chkAppInfoLocation.Unchecked
        Me.dbiCalendarWPF1.AppInfoDisplayLocation = False
    End Sub

    Private Sub chkAppImages_Checked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles chkAppImages.Checked
        If Not dbiCalendarWPF1 Is Nothing Then
            Dim bFirstImage As Boolean = True
            ' Every appointment gets Image1 = 0, but only the first in the collection also gets
            ' Image2 = 1 and Image3 = 2, because the flag is cleared after that first pass.
            For Each calApp As dbiAppointmentItem In dbiCalendarWPF1.Appointments
                With calApp
                    ' These numbers are positions in the calendar's Images list, in the order
                    ' LoadImages added them.
                    .Image1 = 0
                    If bFirstImage Then
                        .Image2 = 1
                        .Image3 = 2
                        bFirstImage = False
                    End If
                End With
            Next
        End If
    End Sub

    Private Sub chkAppImages_Unchecked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles chkAppImages.Unchecked
        For Each calApp As dbiAppointmentItem In dbiCalendarWPF1.Appointments
            With calApp
                ' -1 is not a position in the Images list, so all three image slots of every
                ' appointment are taken off it.
                .Image1 = -1
                .Image2 = -1
                .Image3 = -1
            End With
        Next
    End Sub

    Private Sub cmbAppMargin_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles cmbAppMargin.SelectionChanged
        ' The indexes map to the combo items 0, 2, 4, 6 and 8 added in Window_Loaded; Case Else
        ' covers index 4 and also -1 when nothing is selected, which gives 8.
        Select Case cmbAppMargin.SelectedIndex
            Case 0
                Me.dbiCalendarWPF1.AppointmentRightMargin = 0
            Case 1
                Me.dbiCalendarWPF1.AppointmentRightMargin = 2
            Case 2
                Me.dbiCalendarWPF1.AppointmentRightMargin = 4
            Case 3
                Me.dbiCalendarWPF1.AppointmentRightMargin = 6
            Case Else
                Me.dbiCalendarWPF1.AppointmentRightMargin = 8
        End Select

    End Sub

    Private Sub ProductPageLink_RequestNavigate(ByVal sender As System.Object, ByVal e As System.Windows.Navigation.RequestNavigateEventArgs) Handles ProductPageLink.RequestNavigate
        ' The URI is handed to the operating system's default handler, and Handled stops the
        ' hyperlink from trying to navigate on its own.
        Process.Start(New ProcessStartInfo(e.Uri.AbsoluteUri))
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Sample contacts are added in a fixed order, because LoadAppointments reads them by position:
    ''' index 0 is Alan Davidson and index 3 is Charles Upton.
    ''' </summary>
    Private Sub LoadContacts()

        Dim Contact As New dbiContactItem
        Contact.FirstName = "Alan"
        Contact.LastName = "Davidson"
        ' The title is built from the names just set, so FirstName and LastName must be assigned
        ' before it.
        Contact.Title = "Mr." & Contact.FirstName & " " & Contact.LastName
        dbiCalendarWPF1.Contacts.Add(Contact)

        Contact = New dbiContactItem
        Contact.FirstName = "Bill"
        Contact.LastName = "Thomas"
        Contact.Title = "Mr." & Contact.FirstName & " " & Contact.LastName
        dbiCalendarWPF1.Contacts.Add(Contact)

        Contact = New dbiContactItem
        Contact.FirstName = "Susan"
        Contact.LastName = "Richards"
        Contact.Title = "Ms." & Contact.FirstName & " " & Contact.LastName
        dbiCalendarWPF1.Contacts.Add(Contact)

        Contact = New dbiContactItem
        Contact.FirstName = "Charles"
        Contact.LastName = "Upton"
        Contact.Title = "Mr." & Contact.FirstName & " " & Contact.LastName
        dbiCalendarWPF1.Contacts.Add(Contact)

        Contact = New dbiContactItem
        Contact.FirstName = "Candice"
        Contact.LastName = "Everton"
        Contact.Title = "Mrs." & Contact.FirstName & " " & Contact.LastName
        dbiCalendarWPF1.Contacts.Add(Contact)

        Contact = New dbiContactItem
        Contact.FirstName = "David"
        Contact.LastName = "Collins"
        Contact.Title = "Mr." & Contact.FirstName & " " & Contact.LastName
        dbiCalendarWPF1.Contacts.Add(Contact)

        Contact = New dbiContactItem
        Contact.FirstName = "Earl"
        Contact.LastName = "Bailey"
        Contact.Title = "Mr." & Contact.FirstName & " " & Contact.LastName
        dbiCalendarWPF1.Contacts.Add(Contact)
    End Sub

    Private Sub LoadTasks()
        ' The task order sets the positions used by LoadAppointments: Personal Appointment is 0
        ' and Project Planning is 2.
        Dim Task As New dbiTaskItem("Personal Appointment")
        dbiCalendarWPF1.Tasks.Add(Task)

        Task = New dbiTaskItem("Departmental Meeting")
        dbiCalendarWPF1.Tasks.Add(Task)

        Task = New dbiTaskItem("Project Planning")
        dbiCalendarWPF1.Tasks.Add(Task)

        Task = New dbiTaskItem("Sales Call")
        dbiCalendarWPF1.Tasks.Add(Task)

    End Sub

    Private Sub LoadLocations()
        ' Each location's Address2 and Address are later combined as "Address2 - Address" for
        ' headers, titles and appointment Location text.
        Dim Location As New dbiLocationItem("Location 1")
        Location.Address = "1st Floor, Building 1000"
        Location.Address2 = "Room 100"
        dbiCalendarWPF1.Locations.Add(Location)

        Location = New dbiLocationItem("Location 2")
        Location.Address = "2nd Floor, Building 2000"
        Location.Address2 = "Room 200"
        dbiCalendarWPF1.Locations.Add(Location)

        Location = New dbiLocationItem("Location 3")
        Location.Address = "3rd Floor, Building 3000"
        Location.Address2 = "Room 300"
        dbiCalendarWPF1.Locations.Add(Location)

        Location = New dbiLocationItem("Location 4")
        Location.Address = "4th Floor, Building 4000"
        Location.Address2 = "Room 400"
        dbiCalendarWPF1.Locations.Add(Location)

    End Sub
    Private Sub LoadImages()
        ' The order of these additions fixes the image indexes 0, 1 and 2 that appointments refer
        ' to.
        dbiCalendarWPF1.Images.Add(Image1.Source)
        dbiCalendarWPF1.Images.Add(Image2.Source)
        dbiCalendarWPF1.Images.Add(Image3.Source)

    End Sub
    Private Sub LoadAppointments()
        ' The appointment list is emptied first, so only these two sample appointments remain.
        dbiCalendarWPF1.Appointments.Clear()
        ' Today is midnight of the current date, so the first appointment runs from 9:00 to 10:45
        ' and the second from 13:00 to 14:00.
        Dim appointment As New dbiAppointmentItem(Today.AddHours(9), Today.AddHours(10).AddMinutes(45), "This is a test appointment")
        appointment.Image1 = 0
        appointment.Image2 = 1
        appointment.Image3 = 2
        ' The location object is added to the appointment's Locations collection, and its text
        ' form is also stored separately in Location.
        appointment.Locations.Add(dbiCalendarWPF1.Locations(1))
        appointment.Location = dbiCalendarWPF1.Locations(1).Address2 & " - " & dbiCalendarWPF1.Locations(1).Address
        appointment.Contacts.Add(dbiCalendarWPF1.Contacts(0))
        appointment.Tasks.Add(dbiCalendarWPF1.Tasks(0))
        dbiCalendarWPF1.Appointments.Add(appointment)
        appointment = New dbiAppointmentItem(Today.AddHours(13), Today.AddHours(14), "This is a second test appointment")
        appointment.Image1 = 1
        appointment.Locations.Add(dbiCalendarWPF1.Locations(2))
        appointment.Location = dbiCalendarWPF1.Locations(2).Address2 & " - " & dbiCalendarWPF1.Locations(2).Address
        appointment.Contacts.Add(dbiCalendarWPF1.Contacts(3))
        appointment.Tasks.Add(dbiCalendarWPF1.Tasks(2))
        dbiCalendarWPF1.Appointments.Add(appointment)
    End Sub

    ''' <summary>
    ''' The Monday returned starts the week that contains dateInWeek, except that a Sunday moves
    ''' forward one day to the following Monday.
    ''' </summary>
    Public Function getFirstMonday(ByVal dateInWeek As Date) As Date
        getFirstMonday = dateInWeek
        Select Case getFirstMonday.DayOfWeek
            Case DayOfWeek.Sunday
                ' Sunday the 14th returns Monday the 15th, so a Sunday is counted as part of the
                ' next week.
                getFirstMonday = dateInWeek.AddDays(1)
            Case Else
                ' Other days step back one day at a time; Wednesday takes two steps back, and a
                ' Monday is returned unchanged.
                Do Until getFirstMonday.DayOfWeek = DayOfWeek.Monday
                    getFirstMonday = getFirstMonday.AddDays(-1)
                Loop
        End Select
    End Function
End Class
