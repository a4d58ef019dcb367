Partial Public Class ConfirmationChallenge
    ' Confirmation dialog box that asks for a tee time's confirmation number before the action
    ' ("Move" or "Delete") is carried out.

    Private _originalAppointment As dbiAppointmentItem
    Private _changedAppointment As dbiAppointmentItem
    Private _appointments As dbiAppointmentItemCollection
    Private _action As String
    ''' <summary>
    ''' Set by OK once the right number is given; closing the dialog without it refuses the action.
    ''' </summary>
    Private _confirmed As Boolean = False

    ''' <summary>
    ''' For a move, changedAppointment is the booking where it was moved to and originalAppointment
    ''' holds where it was; for a delete, both are the booking.
    ''' </summary>
    Public Sub New(ByVal originalAppointment As dbiAppointmentItem, ByVal changedAppointment As dbiAppointmentItem, ByVal appointments As dbiAppointmentItemCollection, ByVal action As String)
        MyBase.New()
        InitializeComponent()

        _originalAppointment = originalAppointment
        _changedAppointment = changedAppointment
        _appointments = appointments
        _action = action
        TextBlockBooking.Text = action & " the tee time of " & originalAppointment.Text & " at " & Format(originalAppointment.Start, "h:mm tt") & _
                                "?  Please enter its confirmation number."
        TextBoxConfirmation.Focus()
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles OKButton.Click
        ' The booking's Tag holds the number that it was given when it was confirmed.
        Dim numberGiven As String = TextBoxConfirmation.Text.Trim
        If numberGiven = "" Or numberGiven <> CStr(_changedAppointment.Tag) Then
            MessageBox.Show("That is not this tee time's confirmation number.", "Invalid Confirmation Number", MessageBoxButton.OK)
            Exit Sub
        End If

        _confirmed = True
        ' A confirmed move leaves the booking where it was moved to.
        If _action = "Delete" Then
            _appointments.Remove(_changedAppointment)
        End If
        Me.DialogResult = True
    End Sub

    Private Sub Window_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Unconfirmed, a moved booking goes back to its original time and course, and a booking to
        ' delete stays.
        If Not _confirmed And _action = "Move" Then
            _changedAppointment.Start = _originalAppointment.Start
            _changedAppointment.End = _originalAppointment.End
            _changedAppointment.Locations.Clear()
            For Each location As dbiLocationItem In _originalAppointment.Locations
                _changedAppointment.Locations.Add(location)
            Next
        End If
    End Sub

End Class
