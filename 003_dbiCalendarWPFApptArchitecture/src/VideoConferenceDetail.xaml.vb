Option Strict On
Option Explicit On

Imports System.Windows
Imports System.Windows.Controls
Imports Dbi.WPFControl

Partial Public Class VideoConferenceDetail
    Inherits System.Windows.Window

    ''' <summary>
    ''' Row model for the attendee list. It copies display text from one calendar contact and keeps
    ''' the contact itself, so the check box handlers can act on it.
    ''' </summary>
    Public Class ContactWithSelected

        Public Sub New(contact2Display As dbiCalendar.dbiContactItem)
            name2Display = contact2Display.Title
            hospital2Display = contact2Display.CompanyName
            location2Display = contact2Display.City + ", " + contact2Display.State
            contactObject = contact2Display
        End Sub
        ''' <summary>
        ''' The row template binds each check box's Tag to this property, which is how the Checked
        ''' and Unchecked handlers get back the contact.
        ''' </summary>
        Public Property contactObject As dbiCalendar.dbiContactItem = Nothing
        'The property isSelected is set once  when we load the contacts at the beginning of the event.
        ' It is not set later when user selects a contact.  The handlers cbSelected_Checked and
        ' cbSelected_Unchecked take care of the user selecting or unselecting a contact.
        Public Property isSelected As Boolean = False
        Public Property name2Display As String
        Public Property hospital2Display As String
        Public Property location2Display As String

    End Class

    ''' <summary>
    ''' The Loaded handler fills this from DataContext, so the caller must set DataContext to the
    ''' appointment being edited. Every edit in the dialog goes straight into this object.
    ''' </summary>
    Public appointment4Detail As dbiCalendar.dbiAppointmentItem
    ''' <summary>
    ''' The caller must fill these before the window loads. calendarContacts feeds the list,
    ''' calendarLocations maps a contact's city to a location, and allAppointments receives adds and
    ''' deletes.
    ''' </summary>
    Public calendarContacts As dbiCalendar.dbiContactItemCollection
    Public calendarLocations As dbiCalendar.dbiLocationItemCollection
    Public Property allContacts As New List(Of ContactWithSelected)
    Public Property allAppointments As dbiCalendar.dbiAppointmentItemCollection
    ''' <summary>
    ''' Snapshot for Cancel. Only Text, Start, End, Contacts and Locations are copied, so only those
    ''' fields can be restored.
    ''' </summary>
    Private hold4Detail As New dbiCalendar.dbiAppointmentItem
    ''' <summary>
    ''' When True, OK adds the appointment to allAppointments. An appointment being edited is
    ''' already in it.
    ''' </summary>
    Private newAppointment As Boolean = False

    'Constructor.  mode4Dialog tells whether a new conference is being added.
    Public Sub New(mode4Dialog As MainWindow.editMode)

        InitializeComponent()
        If mode4Dialog = MainWindow.editMode.newAppointment Then
            newAppointment = True
        End If
    End Sub
    'Set the appointments in hold4Detail 
    Private Sub VideoConferenceDetail_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        'IT IS CRITICAL TO SET the appointment4Detail from the Datacontext!!!!!
        appointment4Detail = CType(Me.DataContext, dbiCalendar.dbiAppointmentItem)
        'hold the original contents of the appointment so that we may put things back
        hold4Detail.Text = appointment4Detail.Text
        ' Entries go into the snapshot's own collections, so later check box changes to the
        ' appointment's lists leave the snapshot unchanged.
        For Each ct In appointment4Detail.Contacts
            hold4Detail.Contacts.Add(ct)
        Next
        For Each lct In appointment4Detail.Locations
            hold4Detail.Locations.Add(lct)
        Next
        hold4Detail.End = appointment4Detail.End
        hold4Detail.Start = appointment4Detail.Start
        'We load the data into a collection here because we have the calendarContacts
        ' for complete list and the app.Contacts are subset
        loadContacts()
        'The ContactsList is displaying all contacts in calendarContacts
        'The user sees the selected ones as marked, so we are good!
        ContactsList.ItemsSource = allContacts

    End Sub
    ''' <summary>
    ''' Set while one of the two handlers below moves the other picker, so that the other handler
    ''' leaves that change alone and the two don't keep setting each other off.
    ''' </summary>
    Private adjustingDateTimes As Boolean = False

    ''' <summary>
    ''' Keeps End on Start's day and after Start. For example, moving Start to 14:00 while End is
    ''' 13:30 on the same day gives End 14:30. Moving Start to another day first carries End's time
    ''' of day over to that day. A Start after 23:30 gives an End on the next day.
    ''' </summary>
    Private Sub UCDateTimeStart_DateTimeValueChanged(sender As Object, e As EventArgs) Handles UCDateTimeStart.DateTimeValueChanged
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
    ''' Mirrors the Start handler: Start follows End's date, and a Start not before End is set 30
    ''' minutes earlier. For example, End 09:00 with Start 09:15 gives Start 08:30.
    ''' </summary>
    Private Sub UCDateTimeEnd_DateTimeValueChanged(sender As Object, e As EventArgs) Handles UCDateTimeEnd.DateTimeValueChanged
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
    ''' Wired in the row template. Each check adds both the contact and the location found for its
    ''' city.
    ''' </summary>
    Private Sub cbSelected_Checked(sender As Object, e As RoutedEventArgs)
        Dim cb = CType(sender, CheckBox)
        Dim ct = CType(cb.Tag, dbiCalendar.dbiContactItem)
        appointment4Detail.Contacts.Add(ct)
        Dim lct = MainWindow.getLocation(ct.City, calendarLocations)
        appointment4Detail.Locations.Add(lct)
    End Sub

    Private Sub cbSelected_Unchecked(sender As Object, e As RoutedEventArgs)
        Dim cb = CType(sender, CheckBox)
        Dim ct = CType(cb.Tag, dbiCalendar.dbiContactItem)
        appointment4Detail.Contacts.Remove(ct)
        Dim lct = MainWindow.getLocation(ct.City, calendarLocations)
        appointment4Detail.Locations.Remove(lct)
    End Sub
    ''' <summary>
    ''' Only an OK answer deletes. The appointment leaves allAppointments and the dialog closes with
    ''' a False result.
    ''' </summary>
    Private Sub deleteConference_Click(sender As Object, e As RoutedEventArgs) Handles deleteConference.Click
        Dim Answer = MessageBox.Show("Continuing with this action will remove the conference from the calendar.  Delete Conference?", "Confirm Delete Request", MessageBoxButton.OKCancel)
        If Answer = MessageBoxResult.OK Then
            allAppointments.Remove(appointment4Detail)
            Me.DialogResult = False
            Me.Close()
        End If
    End Sub
    Private Sub OKButton_Click(sender As Object, e As RoutedEventArgs) Handles OKButton.Click
        Dim errorString As String = ""
        ' errControl holds the first failing control. Once it is set, each later message needs a
        ' blank line to separate it from the earlier ones.
        Dim errControl As Control = Nothing
        If UCDateTimeStart.DateTimeValue >= UCDateTimeEnd.DateTimeValue Then
            errorString = "Start must be less than the end"
            errControl = UCDateTimeStart
        End If
        If TextBoxDetails.Text.Trim.Length = 0 Then
            ' Example: with no details and one attendee, both messages appear with a blank line
            ' between them, and focus goes to TextBoxDetails.
            errorString &= CStr(IIf(errControl Is Nothing, "", vbCrLf + vbCrLf)) + "No Details have been entered for conference."
            If errControl Is Nothing Then
                errControl = TextBoxDetails
            End If
        End If
        If appointment4Detail.Contacts.Count < 2 Then
            errorString &= CStr(IIf(errControl Is Nothing, "", vbCrLf + vbCrLf)) + "There must be at least two attendees for a conference."
            If errControl Is Nothing Then
                errControl = ContactsList
            End If
        End If
        ' Setting DialogResult closes the dialog. The bindings have already written the edits into
        ' appointment4Detail, so nothing else is saved here.
        If errControl Is Nothing Then
            If newAppointment Then allAppointments.Add(appointment4Detail)
            DialogResult = True
        Else
            Dim errMessage = "Please address the following ... " + vbCrLf + vbCrLf + errorString
            MessageBox.Show(errMessage, "Invalid Data", MessageBoxButton.OK)
            errControl.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Pressing Esc also runs this handler, because the button has IsCancel set. It puts back every
    ''' field the snapshot holds.
    ''' </summary>
    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        appointment4Detail.Text = hold4Detail.Text

        ' Clearing before refilling drops contacts added by check boxes and brings back ones that
        ' were removed.
        appointment4Detail.Contacts.Clear()
        For Each ct In hold4Detail.Contacts
            appointment4Detail.Contacts.Add(ct)
        Next

        appointment4Detail.Locations.Clear()
        For Each lct In hold4Detail.Locations
            appointment4Detail.Locations.Add(lct)
        Next
        appointment4Detail.End = hold4Detail.End
        appointment4Detail.Start = hold4Detail.Start

        DialogResult = False
    End Sub
    ''' <summary>
    ''' Called once from Loaded. It appends without clearing, so a second call would list every
    ''' contact twice.
    ''' </summary>
    Private Sub loadContacts()
        For Each ct In calendarContacts
            Dim ctSel = New ContactWithSelected(ct)
            ' A contact counts as selected when the appointment's own Contacts collection already
            ' holds it.
            ctSel.isSelected = appointment4Detail.Contacts.Contains(ct)
            allContacts.Add(ctSel)
        Next
    End Sub
End Class
