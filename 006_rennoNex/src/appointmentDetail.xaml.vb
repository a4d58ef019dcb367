Imports System.Windows
Imports System.Windows.Controls
Imports Dbi.WPFControl

''' <summary>
''' Edits the appointment passed in as DataContext in place. hold4Detail keeps a snapshot, so Cancel
''' can copy the old values back, while OK leaves the edits already made.
''' </summary>
Public Class appointmentDetail
    ''' <summary>
    ''' Set from DataContext on Loaded. Every handler below writes straight into this item, so
    ''' changes are live on the appointment before OK is pressed.
    ''' </summary>
    Public appointment4Detail As dbiCalendar.dbiAppointmentItem
    ''' <summary>
    ''' Used only by Delete, which removes appointment4Detail from this collection.
    ''' </summary>
    Public allAppointments As dbiCalendar.dbiAppointmentItemCollection
    Public allContacts As dbiCalendar.dbiContactItemCollection
    ''' <summary>
    ''' The Tag of each location radio button (0 to 3) is an index into this collection, so its
    ''' order must match the buttons.
    ''' </summary>
    Public allLocations As dbiCalendar.dbiLocationItemCollection
    ''' <summary>
    ''' Indexed by the Tag of the task radio buttons, like allLocations.
    ''' </summary>
    Public allTasks As dbiCalendar.dbiTaskItemCollection
    ''' <summary>
    ''' Snapshot taken on Loaded. Only the first location, contact and task are kept, because the
    ''' dialog lets the user choose one of each.
    ''' </summary>
    Private hold4Detail As New dbiCalendar.dbiAppointmentItem

    Private Sub appointmentDetail_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        'Put initial values in the detail screen
        appointment4Detail = Me.DataContext

        'save initial values in case of cancel
        hold4Detail.Start = appointment4Detail.Start
        hold4Detail.End = appointment4Detail.End
        hold4Detail.Text = appointment4Detail.Text
        ' Each list is copied only when it is non-empty, so Cancel can tell an empty original
        ' apart and restore it as empty.
        If appointment4Detail.Locations.Count > 0 Then
            hold4Detail.Locations.Add(appointment4Detail.Locations(0))
            hold4Detail.Location = appointment4Detail.Location
        End If
        If appointment4Detail.Contacts.Count > 0 Then
            hold4Detail.Contacts.Add(appointment4Detail.Contacts(0))
        End If
        If appointment4Detail.Tasks.Count > 0 Then
            hold4Detail.Tasks.Add(appointment4Detail.Tasks(0))
        End If
        hold4Detail.Image1 = appointment4Detail.Image1
        hold4Detail.Image2 = appointment4Detail.Image2
        hold4Detail.Image3 = appointment4Detail.Image3

        'Select Location
        Dim lIdx As Integer = -1
        If appointment4Detail.Locations.Count > 0 Then lIdx = allLocations.IndexOf(appointment4Detail.Locations(0))
        ' Indexes 0 to 3 check the matching button; any other index, including -1, leaves all four
        ' unchecked. Checking a button raises RadioButtonLocation_Checked, which replaces Locations
        ' with the same item and rebuilds Location as Address2 - Address.
        Select Case lIdx
            Case 0
                Me.RadioButton100.IsChecked = True
            Case 1
                Me.RadioButton200.IsChecked = True
            Case 2
                Me.RadioButton300.IsChecked = True
            Case 3
                Me.RadioButton400.IsChecked = True
        End Select

        'Select Task
        lIdx = -1
        If appointment4Detail.Tasks.Count > 0 Then lIdx = allTasks.IndexOf(appointment4Detail.Tasks(0))
        ' Same mapping as for locations; checking a button raises RadioButtonTask_Checked.
        Select Case lIdx
            Case 0
                Me.RadioButtonTask1.IsChecked = True
            Case 1
                Me.RadioButtonTask2.IsChecked = True
            Case 2
                Me.RadioButtonTask3.IsChecked = True
            Case 3
                Me.RadioButtonTask4.IsChecked = True
        End Select

        'Select Contact
        Me.ContactsList.ItemsSource = allContacts
        ' ItemsSource is set first so the index refers to allContacts rows. Setting SelectedIndex
        ' raises ContactsList_SelectionChanged. An appointment with no contact selects no row.
        If appointment4Detail.Contacts.Count > 0 Then Me.ContactsList.SelectedIndex = allContacts.IndexOf(appointment4Detail.Contacts(0))

        'ChkBox Images
        Me.chkBoxImage1.IsChecked = (appointment4Detail.Image1 <> -1)
        Me.chkBoxImage2.IsChecked = (appointment4Detail.Image2 <> -1)
        Me.chkBoxImage3.IsChecked = (appointment4Detail.Image3 <> -1)
    End Sub

    ''' <summary>
    ''' Set while one of the two handlers below moves the other picker, so that the other handler
    ''' leaves that change alone and the two don't keep setting each other off.
    ''' </summary>
    Private adjustingDateTimes As Boolean = False

    Private Sub UCDateTimeStart_DateTimeValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UCDateTimeStart.DateTimeValueChanged
        If adjustingDateTimes Then Exit Sub
        adjustingDateTimes = True
        ' Moves End onto Start's date and keeps End's time of day. For example, Start on day 2 at
        ' 10:00 with End on day 1 at 11:00 gives End on day 2 at 11:00.
        If Me.UCDateTimeEnd.DateTimeValue.Date <> Me.UCDateTimeStart.DateTimeValue.Date Then
            Me.UCDateTimeEnd.DateTimeValue = Me.UCDateTimeStart.DateTimeValue.Date.Add(Me.UCDateTimeEnd.DateTimeValue.TimeOfDay)
        End If
        ' If End is not after Start, End becomes Start plus 30 minutes. For example, Start 14:00
        ' and End 13:00 gives End 14:30; a Start after 23:30 gives an End on the next day.
        If Me.UCDateTimeEnd.DateTimeValue.TimeOfDay <= Me.UCDateTimeStart.DateTimeValue.TimeOfDay Then
            Me.UCDateTimeEnd.DateTimeValue = Me.UCDateTimeStart.DateTimeValue.AddMinutes(30)
        End If
        adjustingDateTimes = False
    End Sub

    Private Sub UCDateTimeEnd_DateTimeValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UCDateTimeEnd.DateTimeValueChanged
        If adjustingDateTimes Then Exit Sub
        adjustingDateTimes = True
        ' Mirror of the Start handler: Start is moved onto End's date and keeps its own time of
        ' day.
        If Me.UCDateTimeEnd.DateTimeValue.Date <> Me.UCDateTimeStart.DateTimeValue.Date Then
            Me.UCDateTimeStart.DateTimeValue = Me.UCDateTimeEnd.DateTimeValue.Date.Add(Me.UCDateTimeStart.DateTimeValue.TimeOfDay)
        End If
        ' If Start is not before End, Start becomes End minus 30 minutes. For example, End 09:00
        ' and Start 10:00 gives Start 08:30.
        If Me.UCDateTimeStart.DateTimeValue.TimeOfDay >= Me.UCDateTimeEnd.DateTimeValue.TimeOfDay Then
            Me.UCDateTimeStart.DateTimeValue = Me.UCDateTimeEnd.DateTimeValue.AddMinutes(-30)
        End If
        adjustingDateTimes = False
    End Sub

    ''' <summary>
    ''' One handler serves all four location buttons. The Tag string is converted to an index into
    ''' allLocations, so Tag "2" picks the third item.
    ''' </summary>
    Private Sub RadioButtonLocation_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles RadioButton200.Checked, RadioButton300.Checked, RadioButton400.Checked, RadioButton100.Checked
        Dim rb As RadioButton = CType(sender, RadioButton)
        Dim lItem As dbiCalendar.dbiLocationItem
        lItem = allLocations.Item(CInt(rb.Tag))
        appointment4Detail.Locations.Clear()
        appointment4Detail.Locations.Add(lItem)
        appointment4Detail.Location = lItem.Address2 + " - " + lItem.Address
    End Sub

    ''' <summary>
    ''' Shared by the four task buttons. Tag selects the allTasks item, which becomes the only task.
    ''' </summary>
    Private Sub RadioButtonTask_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles RadioButtonTask2.Checked, RadioButtonTask3.Checked, RadioButtonTask4.Checked, RadioButtonTask1.Checked
        Dim rb As RadioButton = CType(sender, RadioButton)
        Dim tItem As dbiCalendar.dbiTaskItem
        tItem = allTasks.Item(CInt(rb.Tag))
        appointment4Detail.Tasks.Clear()
        appointment4Detail.Tasks.Add(tItem)
    End Sub

    Private Sub chkBoxImage_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles chkBoxImage1.Checked, chkBoxImage2.Checked, chkBoxImage3.Checked
        Dim cb As CheckBox = CType(sender, CheckBox)
        ' Tells the three boxes apart by control name and stores that box's fixed value in the
        ' matching image property.
        Select Case cb.Name
            Case "chkBoxImage1"
                appointment4Detail.Image1 = 0
            Case "chkBoxImage2"
                appointment4Detail.Image2 = 1
            Case "chkBoxImage3"
                appointment4Detail.Image3 = 2
        End Select
    End Sub

    Private Sub chkBoxImage_Unchecked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles chkBoxImage1.Unchecked, chkBoxImage2.Unchecked, chkBoxImage3.Unchecked
        Dim cb As CheckBox = CType(sender, CheckBox)
        ' Stores -1, the same no-image value that Loaded tests for.
        Select Case cb.Name
            Case "chkBoxImage1"
                appointment4Detail.Image1 = -1
            Case "chkBoxImage2"
                appointment4Detail.Image2 = -1
            Case "chkBoxImage3"
                appointment4Detail.Image3 = -1
        End Select
    End Sub

    Private Sub ContactsList_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles ContactsList.SelectionChanged
        appointment4Detail.Contacts.Clear()
        ' The selected list index maps directly into allContacts because that collection is the
        ' ListBox's ItemsSource.
        appointment4Detail.Contacts.Add(allContacts.Item(ContactsList.SelectedIndex))
    End Sub

    Private Sub deleteAppointment_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles deleteAppointment.Click
        Dim deleteIt As MessageBoxResult
        ' Only OK deletes. Cancel or closing the box leaves the appointment and the dialog as they
        ' are.
        deleteIt = MessageBox.Show("Continuing with this action will remove the appointment from the calendar.  Delete Appointment?", "Confirm Delete Request", MessageBoxButton.OKCancel)
        If deleteIt = MessageBoxResult.OK Then
            allAppointments.Remove(appointment4Detail)
            Me.Close()
        End If
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles OKButton.Click
        ' Confirms the edits already written into appointment4Detail; nothing is copied here.
        Me.DialogResult = True
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles CancelButton.Click
        ' Copies the snapshot back field by field. Location is cleared first so an original
        ' without a location ends up blank.
        appointment4Detail.Start = hold4Detail.Start
        appointment4Detail.End = hold4Detail.End
        appointment4Detail.Text = hold4Detail.Text
        appointment4Detail.Locations.Clear()
        appointment4Detail.Location = ""
        If hold4Detail.Locations.Count > 0 Then
            appointment4Detail.Locations.Add(hold4Detail.Locations(0))
            appointment4Detail.Location = hold4Detail.Location
        End If
        appointment4Detail.Contacts.Clear()
        If hold4Detail.Contacts.Count > 0 Then
            appointment4Detail.Contacts.Add(hold4Detail.Contacts(0))
        End If
        appointment4Detail.Tasks.Clear()
        If hold4Detail.Tasks.Count > 0 Then
            appointment4Detail.Tasks.Add(hold4Detail.Tasks(0))
        End If
        appointment4Detail.Image1 = hold4Detail.Image1
        appointment4Detail.Image2 = hold4Detail.Image2
        appointment4Detail.Image3 = hold4Detail.Image3

        ' Signals a cancelled dialog after the restore has finished.
        Me.DialogResult = False
    End Sub

End Class
