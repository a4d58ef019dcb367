Imports System.Windows
Imports System.Windows.Controls
Imports Dbi.WPFControl


Partial Public Class ApptDetail


    ''' <summary>
    ''' Wraps one calendar contact as a row for the Contacts checkbox list. The display strings are
    ''' built once in the constructor, and contactObject is bound to the checkbox Tag so the Checked
    ''' and Unchecked handlers can add or remove that exact object on the appointment.
    ''' </summary>
    Class ContactWithSelected
        Public Property contactObject As dbiCalendar.dbiContactItem = Nothing
        Public Property isSelected As Boolean = False
        Public Property name2Display As String
        Public Property company2Display As String
        Public Property location2Display As String

        Public Sub New(contact2Display As dbiCalendar.dbiContactItem)
            name2Display = contact2Display.Title
            ' The company is shown in parentheses, so a company named X appears as "(X)". Address
            ' and City are joined by a space, followed by a comma and then State.
            company2Display = "(" & contact2Display.CompanyName & ")"
            location2Display = contact2Display.Address & " " & contact2Display.City & ", " & contact2Display.State
            contactObject = contact2Display
        End Sub

    End Class

    ''' <summary>
    ''' Row wrapper for the Locations list, built the same way. locationObject is bound to the
    ''' checkbox Tag.
    ''' </summary>
    Class LocationWithSelected
        Public Property locationObject As dbiCalendar.dbiLocationItem = Nothing
        Public Property isSelected As Boolean = False
        Public Property title2Display As String
        Public Property address2Display As String

        Public Sub New(location2Display As dbiCalendar.dbiLocationItem)
            title2Display = location2Display.Title
            ' A " - " separator follows the title, then Address2, then Address in parentheses.
            address2Display = " - " & location2Display.Address2 & " (" & location2Display.Address & ")"
            locationObject = location2Display
        End Sub

    End Class

    ''' <summary>
    ''' Row wrapper for the Tasks list. Only the subject is shown, and taskObject is bound to the
    ''' checkbox Tag.
    ''' </summary>
    Class TaskWithSelected
        Public Property taskObject As dbiCalendar.dbiTaskItem = Nothing
        Public Property isSelected As Boolean = False
        Public Property subject2Display As String

        Public Sub New(task2Display As dbiCalendar.dbiTaskItem)
            subject2Display = task2Display.Subject
            taskObject = task2Display
        End Sub

    End Class
    ''' <summary>
    ''' Row lists handed to the three ListBoxes as ItemsSource in ApptDetail_Loaded. They are plain
    ''' lists filled once, so rows added afterwards won't show up in the list.
    ''' </summary>
    Public Property allContacts As New List(Of ContactWithSelected)
    Public Property allLocations As New List(Of LocationWithSelected)
    Public Property allTasks As New List(Of TaskWithSelected)

    ''' <summary>
    ''' The appointment collection that the delete button removes appointment4Detail from.
    ''' </summary>
    Public Property allAppointments As dbiCalendar.dbiAppointmentItemCollection
    ''' <summary>
    ''' Calendar-wide collections that must be assigned before the window loads. Loaded, the load
    ''' methods and Cancel all read them, and linked items are located by IndexOf within them.
    ''' </summary>
    Public calendarContacts As dbiCalendar.dbiContactItemCollection
    Public calendarLocations As dbiCalendar.dbiLocationItemCollection
    Public calendarTasks As dbiCalendar.dbiTaskItemCollection
    ''' <summary>
    ''' The appointment being edited, taken from the DataContext on load. The XAML bindings and
    ''' checkbox handlers change it directly, so edits are live before OK is pressed.
    ''' </summary>
    Private appointment4Detail As dbiCalendar.dbiAppointmentItem
    ''' <summary>
    ''' Snapshot that Cancel copies back from. It is never bound or shown.
    ''' </summary>
    Private hold4Detail As New dbiCalendar.dbiAppointmentItem

    ''' <summary>
    ''' Runs when the window loads. It snapshots every editable field into hold4Detail first, then
    ''' builds and binds the three row lists. DataContext is read late-bound, so it must expose
    ''' appointment4Detail.
    ''' </summary>
    Private Sub ApptDetail_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        appointment4Detail = Me.DataContext.appointment4Detail

        'anything into appointment object that will let me cancel without updating it
        hold4Detail.AllDayEvent = appointment4Detail.AllDayEvent
        hold4Detail.Text = appointment4Detail.Text
        For Each myContact In appointment4Detail.Contacts
            ' Adds the calendarContacts instance found by IndexOf. Every linked contact must be in
            ' calendarContacts, otherwise IndexOf returns -1 and the indexer throws.
            hold4Detail.Contacts.Add(calendarContacts(calendarContacts.IndexOf(myContact)))
        Next
        For Each myLocation In appointment4Detail.Locations
            hold4Detail.Locations.Add(calendarLocations(calendarLocations.IndexOf(myLocation)))
        Next
        For Each myTask In appointment4Detail.Tasks
            ' Tasks are copied as they are, without a lookup in calendarTasks.
            hold4Detail.Tasks.Add(myTask)
        Next
        hold4Detail.End = appointment4Detail.End
        hold4Detail.Start = appointment4Detail.Start
        hold4Detail.IsRecurring = appointment4Detail.IsRecurring

        ' Each load reads appointment4Detail's links to set isSelected, so it must run after the
        ' assignment above.
        loadContacts()
        ContactsWithCheckBox.ItemsSource = allContacts

        loadLocations()
        LocationsWithCheckBox.ItemsSource = allLocations

        loadTasks()
        TasksWithCheckBox.ItemsSource = allTasks

    End Sub

    ''' <summary>
    ''' Set while one of the two handlers below moves the other picker, so that the other handler
    ''' leaves that change alone and the two don't keep setting each other off.
    ''' </summary>
    Private adjustingDateTimes As Boolean = False

    ''' <summary>
    ''' Keeps End on Start's day and after Start. First End is moved to Start's date, keeping End's
    ''' time of day. Then, if End's time is not later, End becomes Start plus 30 minutes. Example:
    ''' Start changes to day D at 10:00 while End is the previous day at 09:30. End first becomes D
    ''' at 09:30, and since 09:30 &lt;= 10:00 it then becomes D at 10:30. A Start after 23:30 gives
    ''' an End on the next day.
    ''' </summary>
    Private Sub UCDateTimeStart_DateTimeValueChanged(sender As System.Object, e As System.EventArgs) Handles UCDateTimeStart.DateTimeValueChanged
        If adjustingDateTimes Then Exit Sub
        adjustingDateTimes = True
        If UCDateTimeEnd.DateTimeValue.Date <> UCDateTimeStart.DateTimeValue.Date Then
            UCDateTimeEnd.DateTimeValue = UCDateTimeStart.DateTimeValue.Date.Add(UCDateTimeEnd.DateTimeValue.TimeOfDay)
        End If
        If UCDateTimeEnd.DateTimeValue.TimeOfDay <= UCDateTimeStart.DateTimeValue.TimeOfDay Then
            UCDateTimeEnd.DateTimeValue = UCDateTimeStart.DateTimeValue.AddMinutes(30)
        End If
        adjustingDateTimes = False
    End Sub

    ''' <summary>
    ''' Mirror of the Start handler. Start is moved onto End's date, keeping Start's time of day,
    ''' and is pulled to 30 minutes before End if it is not earlier. Example: End at 09:00 with
    ''' Start at 09:00 gives Start 08:30.
    ''' </summary>
    Private Sub UCDateTimeEnd_DateTimeValueChanged(sender As System.Object, e As System.EventArgs) Handles UCDateTimeEnd.DateTimeValueChanged
        If adjustingDateTimes Then Exit Sub
        adjustingDateTimes = True
        If UCDateTimeEnd.DateTimeValue.Date <> UCDateTimeStart.DateTimeValue.Date Then
            UCDateTimeStart.DateTimeValue = UCDateTimeEnd.DateTimeValue.Date.Add(UCDateTimeStart.DateTimeValue.TimeOfDay)
        End If
        If UCDateTimeStart.DateTimeValue.TimeOfDay >= UCDateTimeEnd.DateTimeValue.TimeOfDay Then
            UCDateTimeStart.DateTimeValue = UCDateTimeEnd.DateTimeValue.AddMinutes(-30)
        End If
        adjustingDateTimes = False
    End Sub

    ''' <summary>
    ''' The Tag holds the calendar's contact object, so the appointment links the same instance that
    ''' calendarContacts holds.
    ''' </summary>
    Private Sub cbContactSelected_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Dim contactCheckBox As CheckBox = CType(sender, CheckBox)
        Dim contactObject As dbiCalendar.dbiContactItem = contactCheckBox.Tag
        appointment4Detail.Contacts.Add(contactObject)
    End Sub

    Private Sub cbContactSelected_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Dim contactCheckBox As CheckBox = CType(sender, CheckBox)
        Dim contactObject As dbiCalendar.dbiContactItem = contactCheckBox.Tag
        ' Removes the object carried in the row's Tag.
        appointment4Detail.Contacts.Remove(contactObject)
    End Sub

    Private Sub cbLocationSelected_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Dim locationCheckBox As CheckBox = CType(sender, CheckBox)
        Dim locationObject As dbiCalendar.dbiLocationItem = locationCheckBox.Tag
        ' Links the location object carried in the row's Tag.
        appointment4Detail.Locations.Add(locationObject)
    End Sub

    Private Sub cbLocationSelected_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Dim locationCheckBox As CheckBox = CType(sender, CheckBox)
        Dim locationObject As dbiCalendar.dbiLocationItem = locationCheckBox.Tag
        appointment4Detail.Locations.Remove(locationObject)
    End Sub

    Private Sub cbTaskSelected_Checked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Dim taskCheckBox As CheckBox = CType(sender, CheckBox)
        Dim taskObject As dbiCalendar.dbiTaskItem = taskCheckBox.Tag
        ' Links the task object carried in the row's Tag.
        appointment4Detail.Tasks.Add(taskObject)
    End Sub

    Private Sub cbTaskSelected_Unchecked(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Dim taskCheckBox As CheckBox = CType(sender, CheckBox)
        Dim taskObject As dbiCalendar.dbiTaskItem = taskCheckBox.Tag
        appointment4Detail.Tasks.Remove(taskObject)
    End Sub

    ''' <summary>
    ''' Asks for OK or Cancel. Only OK removes the appointment from allAppointments and closes with
    ''' DialogResult False, and choosing Cancel in the message box leaves everything untouched.
    ''' </summary>
    Private Sub DeleteAppointmentButton_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles DeleteAppointmentButton.Click
        Dim message As String = "Continuing with this action will remove the appointment from the calendar.  Delete Appointment?"
        Dim caption As String = "Confirm Delete Request"
        Dim Buttons As MessageBoxButton = MessageBoxButton.OKCancel
        Dim answer As MessageBoxResult = MessageBox.Show(message, caption, Buttons)
        If answer = MessageBoxResult.OK Then
            Me.allAppointments.Remove(appointment4Detail)
            Me.DialogResult = False
            Me.Close()
        End If
    End Sub

    Private Sub OKButton_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles OKButton.Click
        ' Edits are already applied to appointment4Detail, so OK only sets a True result.
        Me.DialogResult = True
    End Sub

    ''' <summary>
    ''' Undoes every edit by copying each snapshot field back. The link lists are cleared and then
    ''' refilled from the snapshot with instances looked up in the calendar collections.
    ''' </summary>
    Private Sub CancelButton_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles CancelButton.Click
        'need to restore what might have been changed
        appointment4Detail.AllDayEvent = hold4Detail.AllDayEvent
        appointment4Detail.Text = hold4Detail.Text

        appointment4Detail.Contacts.Clear()
        For Each myContact In hold4Detail.Contacts
            appointment4Detail.Contacts.Add(calendarContacts(calendarContacts.IndexOf(myContact)))
        Next

        appointment4Detail.Locations.Clear()
        For Each myLocation In hold4Detail.Locations
            appointment4Detail.Locations.Add(calendarLocations(calendarLocations.IndexOf(myLocation)))
        Next

        appointment4Detail.Tasks.Clear()
        For Each myTask In hold4Detail.Tasks
            ' Unlike Loaded, tasks are looked up here in calendarTasks, so every snapshot task
            ' must be present there, or the -1 index throws.
            appointment4Detail.Tasks.Add(calendarTasks(calendarTasks.IndexOf(myTask)))
        Next

        appointment4Detail.End = hold4Detail.End
        appointment4Detail.Start = hold4Detail.Start
        appointment4Detail.IsRecurring = hold4Detail.IsRecurring

        ' Cancel reports False, the same result as Delete.
        Me.DialogResult = False
    End Sub

    ''' <summary>
    ''' Builds one row per calendar contact, in calendar order, and marks it selected when the
    ''' appointment already links it. allContacts is never cleared, so each extra call appends a
    ''' duplicate set of rows.
    ''' </summary>
    Private Sub loadContacts()
        For Each myContact In calendarContacts
            Dim aContact As New ContactWithSelected(myContact)
            'I think ".Contains" works because the reference to appointments calendarContacts is same
            'True - I can change one in one appointment that has contact and reflects in calendarContact
            'That will have to change in calendarlocation or calendartask when I get to that
            aContact.isSelected = appointment4Detail.Contacts.Contains(myContact)
            allContacts.Add(aContact)
        Next
    End Sub

    ''' <summary>
    ''' Same as loadContacts, for locations.
    ''' </summary>
    Private Sub loadLocations()
        For Each myLocation In calendarLocations
            Dim aLocation As New LocationWithSelected(myLocation)
            'I think ".Contains" works because the reference to appointments calendarContacts is same
            'True - I can change one in one appointment that has contact and reflects in calendarContact
            'That will have to change in calendarlocation or calendartask when I get to that
            aLocation.isSelected = appointment4Detail.Locations.Contains(myLocation)
            allLocations.Add(aLocation)
        Next
    End Sub

    ''' <summary>
    ''' Same as loadContacts, for tasks.
    ''' </summary>
    Private Sub loadTasks()
        For Each myTask In calendarTasks
            Dim aTask As New TaskWithSelected(myTask)
            'I think ".Contains" works because the reference to appointments calendarContacts is same
            'True - I can change one in one appointment that has contact and reflects in calendarContact
            'That will have to change in calendarlocation or calendartask when I get to that
            aTask.isSelected = appointment4Detail.Tasks.Contains(myTask)
            allTasks.Add(aTask)
        Next
    End Sub

End Class
