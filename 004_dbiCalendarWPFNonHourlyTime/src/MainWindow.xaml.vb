Imports System.Windows
Imports System.Windows.Resources
Imports System.IO
Imports System.Windows.Navigation
Imports dbi.WPFControl.dbiCalendar
Partial Public Class MainWindow

    ''' <summary>
    ''' Cryptographic random source used only to draw the four-digit confirmation number given to
    ''' each newly completed booking.
    ''' </summary>
    Dim _myConfirmationGenerator As New System.Security.Cryptography.RNGCryptoServiceProvider
    ''' <summary>
    ''' Guards against opening a second move-confirmation dialog while one is already showing, since
    ''' the change event can fire again while the modal window is open.
    ''' </summary>
    Dim _ChallengeOpen As Boolean = False

    Private Sub TabSampleApplication_GotFocus(sender As Object, e As System.Windows.RoutedEventArgs) Handles TabSampleApplication.GotFocus
        ' Passes keyboard focus to the calendar whenever its tab gets focus, so mouse swipes and
        ' typing go straight to the tee sheet.
        dbiCalendarWPF1.Focus()
    End Sub


    Private Sub dbiCalendarWPF1_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles dbiCalendarWPF1.Loaded

        ' The calendar stays hidden while the day's bookings are read and assigned, and is shown
        ' again once the collection is in place.
        dbiCalendarWPF1.Visibility = Windows.Visibility.Hidden


        loadTeeTimes("NamesToday.txt", Today.Date)


        dbiCalendarWPF1.Visibility = Windows.Visibility.Visible
        ' Adds a shaded dead zone from 8:00 to 13:30 on the third location, blocking bookings
        ' there. The alpha of 60 out of 255 keeps the cells underneath visible.
        Dim CustomArea As New dbiCustomArea
        CustomArea.DeadZone = True
        CustomArea.Background = New System.Windows.Media.SolidColorBrush( _
                                        Windows.Media.Color.FromArgb( _
                                        60, 0, 0, 0))
        CustomArea.Start = Today.Date.AddHours(8)
        CustomArea.End = CustomArea.Start.AddHours(5).AddMinutes(30)
        CustomArea.Location = dbiCalendarWPF1.Locations(2)
        dbiCalendarWPF1.CustomAreas.Add(CustomArea)
    End Sub

    Private Sub dbiCalendarWPF1_AfterUserDrawnDayViewCell(ByVal sender As System.Object, ByVal e As dbi.WPFControl.dbiCalendar.AfterUserDrawnDayViewCellEventArgs) Handles dbiCalendarWPF1.AfterUserDrawnDayViewCell
        ' Column 2 is the column shaded as a dead zone in the Loaded handler. Only cells starting
        ' after 480 and before 780 get the tournament label.
        If e.Column = 2 Then
            If e.Start > 480 And e.Start < 780 Then
                ' With 8-unit cells, remainder 4 picks every other cell. For example, 484 and 500
                ' get the label but 492 does not, so the label is not repeated in every cell.
                If e.Start Mod 16 = 4 Then
                                   'Setup a new Text element for this cell   '
                    Dim textElem As New System.Windows.Controls.TextBlock
                    textElem.Text = "Tournament: Ladies Mid Season Invitational"
                    textElem.TextWrapping = Windows.TextWrapping.Wrap
                 
                    ' Sizing the text block to the cell lets the long label wrap inside the cell
                    ' instead of running into its neighbours.
                    textElem.Width = e.Rect.Width
                    textElem.Height = e.Rect.Height
                    System.Windows.Controls.Canvas.SetLeft(textElem, e.Rect.Left + 2)

                    System.Windows.Controls.Canvas.SetTop(textElem, e.Rect.Top)


               'Add the element and position it in the passed Canvas
                    e.Canvas.Children.Add(textElem)
                End If
            End If
        End If
    End Sub

    Private Sub dbiCalendarWPF1_BeforeUserDrawnDayHeader(ByVal sender As System.Object, ByVal e As dbi.WPFControl.dbiCalendar.BeforeUserDrawnDayHeaderEventArgs) Handles dbiCalendarWPF1.BeforeUserDrawnDayHeader
    

        ' A header with no location is the overall day header rather than a per-course header, so
        ' only that one gets the long dated title.
        If e.Location Is Nothing Then
            e.Text = "Mystic Mountain Golf Course Tee Schedule for " + Format(e.Date, "dddd MMMM dd, yyyy")
        End If
    End Sub

    Private Sub dbiCalendarWPF1_BeforeTimeSelect(ByVal sender As System.Object, ByVal e As dbi.WPFControl.dbiCalendar.BeforeTimeSelectEventArgs) Handles dbiCalendarWPF1.BeforeTimeSelect

        ' A selection longer than 8 is refused, which matches the fixed 8-minute length of every
        ' tee time. One swipe therefore books a single slot.
        If e.End - e.Start > 8 Then
            e.AllowSelect = False
        End If
    End Sub

    Private Sub dbiCalendarWPF1_BeforeAppointmentAdd(ByVal sender As System.Object, ByVal e As dbi.WPFControl.dbiCalendar.BeforeAppointmentAddEventArgs) Handles dbiCalendarWPF1.BeforeAppointmentAdd
        ' An empty new booking gets placeholder text as a prompt. The placeholder is stripped
        ' again when the booking is checked on change or unselect.
        If e.Appointment.Text = "" Then
            e.Appointment.Text = "Please enter name here"
        End If

    End Sub

    Private Sub dbiCalendarWPF1_BeforeAppointmentChange(ByVal sender As System.Object, ByVal e As dbi.WPFControl.dbiCalendar.BeforeAppointmentChangeEventArgs) Handles dbiCalendarWPF1.BeforeAppointmentChange
        ' Only completed bookings (read-only ones) go through the move checks here. New bookings
        ' are checked after their change instead.
        If e.Appointment.ReadOnly Then
            Dim diffAppointment As New TimeSpan
            diffAppointment = e.Appointment.End - e.Appointment.Start
            ' TotalMinutes is the whole length of the span, so a resize that changes the 8-minute
            ' length is refused. A plain drag to another slot keeps the length and goes on to the
            ' conflict check.
            If diffAppointment.TotalMinutes <> 8 Then
                e.AllowChange = False
                Exit Sub
            End If
            ' A move that overlaps another booking on the same course and day is refused before
            ' any dialog is shown.
            If appointmentConflicts(e.Appointment) Then
                e.AllowChange = False
            Else

                If Me._ChallengeOpen = False Then
                    Me._ChallengeOpen = True
                    ' The dialog receives the booking before and after the move plus the whole
                    ' collection, with the action name "Move".
                    Dim myConfirmationWindow As New ConfirmationChallenge( _
                                           e.OriginalAppointment, _
                                           e.Appointment, _
                                           dbiCalendarWPF1.Appointments, _
                                           "Move")
                    myConfirmationWindow.WindowStartupLocation = WindowStartupLocation.CenterScreen
                    myConfirmationWindow.Topmost = True
                    myConfirmationWindow.ShowDialog()
                    Me._ChallengeOpen = False
                End If
            End If

        End If
    End Sub

    Private Sub dbiCalendarWPF1_AfterAppointmentChange(ByVal sender As System.Object, ByVal e As dbi.WPFControl.dbiCalendar.AfterAppointmentChangeEventArgs) Handles dbiCalendarWPF1.AfterAppointmentChange
        If Not e.Appointment.ReadOnly Then


            If e.Appointment.Text.Contains("Please enter name here") Then
                e.Appointment.Text = e.Appointment.Text.Replace("Please enter name here", "")
            End If
            ' A name must have at least 5 characters after trimming and contain a space, for
            ' example "Jo Li". Failing entries are removed from the calendar, not left for
            ' correction.
            If e.Appointment.Text.Trim.Length < 5 Or Not e.Appointment.Text.Trim.Contains(" ") Then
                MessageBox.Show("Invalid Name entry.  Please enter full name of person reserving the tee time.", _
                    "Invalid Name", MessageBoxButton.OK)

                dbiCalendarWPF1.Appointments.Remove(e.Appointment)
                Exit Sub
            End If
            'This appointment is completed, give it a random Confirmation number and lock it down    '
            e.Appointment.ReadOnly = True
            ' An upper bound of 3 gives four bytes, exactly what ToUInt32 reads.
            Dim cBytes(3) As Byte
            _myConfirmationGenerator.GetBytes(cBytes)
            ' The remainder lies in 0..8998, so the number is always 1000..9998 and has four
            ' digits. For example, a draw of 9000 gives 9000 mod 8999 = 1, so the number is 1001.
            Dim cNum As Integer = 1000 + CInt(BitConverter.ToUInt32(cBytes, 0) Mod 8999UI)
            Dim cNumString As String = cNum.ToString
            e.Appointment.Tag = cNumString
            MessageBox.Show("Tee Time Confirmed.  " + vbCrLf + vbCrLf + "Please note your confirmation number ... " + cNumString + vbCrLf + vbCrLf + "THIS IS REQUIRED TO MOVE OR DELETE YOUR TEE TIME.", "Tee Time Confirmation", MessageBoxButton.OK)


        End If
    End Sub

    Private Sub dbiCalendarWPF1_AfterAppointmentUnselect(ByVal sender As System.Object, ByVal e As dbi.WPFControl.dbiCalendar.AfterAppointmentUnselectEventArgs) Handles dbiCalendarWPF1.AfterAppointmentUnselect
        If e.Appointment.Text.Contains("Please enter name here") Then
            e.Appointment.Text = e.Appointment.Text.Replace("Please enter name here", "")
        End If
        ' Uses the same name rule as AfterAppointmentChange. This catches a booking that is
        ' deselected without ever being edited, such as one still showing only the placeholder.
        If e.Appointment.Text.Trim.Length < 5 Or Not e.Appointment.Text.Trim.Contains(" ") Then
            MessageBox.Show("Invalid Name entry.  Please enter full name of person reserving the tee time.", _
                "Invalid Name", MessageBoxButton.OK)
            dbiCalendarWPF1.Appointments.Remove(e.Appointment)
            Exit Sub
        End If
    End Sub

    Private Sub dbiCalendarWPF1_AppButtonClick(ByVal sender As System.Object, ByVal e As dbi.WPFControl.dbiCalendar.AppButtonClickEventArgs) Handles dbiCalendarWPF1.AppButtonClick
        ' Deleting passes the same booking as both the original and the changed item, because
        ' nothing moves. The action name "Delete" is passed instead of "Move".
        Dim myConfirmationWindow As New ConfirmationChallenge( _
                                e.Appointment, _
                                e.Appointment, _
                                dbiCalendarWPF1.Appointments, _
                                "Delete")
        myConfirmationWindow.WindowStartupLocation = WindowStartupLocation.CenterScreen
        myConfirmationWindow.ShowDialog()

    End Sub

    Private Sub ProductPageLink_RequestNavigate(sender As Object, e As RequestNavigateEventArgs) Handles ProductPageLink.RequestNavigate
        ' Opens the link in the default browser. Setting Handled stops WPF from trying to navigate
        ' inside the window as well.
        System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo(e.Uri.AbsoluteUri))
        e.Handled = True
    End Sub

    Private Sub loadTeeTimes(ByVal nameOfFile2Load As String, ByVal date2Load As Date)
        Dim appointments As String = ""

        Dim appDBI As New Dbi.WPFControl.dbiCalendar.dbiAppointmentItemCollection

        Dim resourceInfo As StreamResourceInfo
        Dim reader As StreamReader
        Dim lines As String()
        ' Reads the tee sheet from a resource compiled into this assembly, addressed by a relative
        ' component URI.
        resourceInfo = System.Windows.Application.GetResourceStream( _
        New System.Uri("/dbiCalendarWPFNonHourlyTime;component/" + nameOfFile2Load, System.UriKind.Relative))


        reader = New StreamReader(resourceInfo.Stream)

        appointments = reader.ReadToEnd()
        reader.Close()
        ' Splitting on each character of the newline pair leaves an empty entry after every line
        ' of a CR/LF file. This is why empty entries are skipped and headers and blank markers
        ' advance i by 2.
        lines = appointments.Split(Environment.NewLine.ToCharArray)
        Dim i As Integer = 0
        Dim c As Integer = 0
        Dim j As Integer = 0
        Dim apLength As Integer = 8
        Dim isHeader As Boolean = False
        ' c counts 8-minute slots from the calendar start time, and j selects the course location
        ' (0, 1 or 2). The last array entry is never read.
        While (i < lines.Count - 1)

            If lines(i).Length > 0 Then
                'Check for New course found, skip over and start processing tee times   '
                If lines(i) = "Course 2" Then
                    'Course 2, reset c   '
                    i += 2
                    j = 1
                    c = 0
                End If
                If lines(i) = "Course 3" Then
                    'Course 3, reset c   '
                    i += 2
                    j = 2
                    ' For this file only, the third course's slots start at 52 instead of 0.
                    If nameOfFile2Load = "NamesToday.txt" Then
                        c = 52
                    Else
                        c = 0
                    End If


                End If

                'Check for Blank time and set c higher if so   '
                If lines(i).Contains("Blank") Then
                    ' "Blank" on its own skips one slot. A numeric prefix such as "3Blank" skips
                    ' that many slots (c += 3). A prefix that Convert.ToInt16 cannot parse throws.
                    If lines(i).Substring(0, 1) = "B" Then
                        c += 1
                        i += 2

                    Else
                        Dim numBlanks As Integer = Convert.ToInt16(lines(i).Substring(0, lines(i).IndexOf("B")))
                        c += numBlanks
                        i += 2

                    End If

                End If

                apLength = 8


                Dim newApp As New dbiAppointmentItem
                newApp.Text = lines(i)

                ' Slot c starts c*8 minutes after TimeStart. For example, c = 2 starts 16 minutes
                ' after the calendar start.
                newApp.Start = date2Load.Date.AddMinutes(dbiCalendarWPF1.TimeStart + c * 8)
                newApp.End = newApp.Start.AddMinutes(apLength)

                newApp.Locations.Add(dbiCalendarWPF1.Locations(j))
                newApp.Locked = False


                ' Loaded bookings are read-only like completed ones, so moving them asks for
                ' confirmation. They all share the confirmation tag "1234".
                newApp.ReadOnly = True
                newApp.Tag = "1234"

                ' Bookings starting at 18:00 or later are dropped, but c still advances. This
                ' keeps the slot count aligned with the file.
                If newApp.Start.Hour < 18 Then
                    appDBI.Add(newApp)
                End If
                c += 1
            End If
            i += 1
        End While
        ' Replaces the calendar's whole collection, discarding any bookings already shown.
        dbiCalendarWPF1.Appointments = appDBI
    End Sub
    ''' <summary>
    ''' Returns True when another booking on the same first location and the same date overlaps the
    ''' tested one by more than zero minutes. The tested booking itself is excluded by reference.
    ''' </summary>
    Function appointmentConflicts(ByVal appointment2Test As dbiAppointmentItem) As Boolean

        appointmentConflicts = False

        'Determine if appointment overlaps the selected appointment    '
        Dim overLappingApps = From allAppointments In dbiCalendarWPF1.Appointments _
                            Where allAppointments.Locations(0) Is appointment2Test.Locations(0) And _
                            allAppointments.Start.Date = appointment2Test.Start.Date And _
                            Not allAppointments Is appointment2Test Select allAppointments


        If overLappingApps.Count > 0 Then
            For Each thisApp As dbiAppointmentItem In overLappingApps
                Dim intersectionTime As TimeSpan
                intersectionTime = GetIntersection(thisApp.Start, thisApp.End, appointment2Test.Start, appointment2Test.End)
                If intersectionTime.TotalMinutes > 0 Then
                    appointmentConflicts = True
                    Exit Function
                End If

            Next

        End If



    End Function
    ''' <summary>
    ''' Returns the length of overlap between two time ranges. An end at or before its start is
    ''' taken to run past midnight, so 24 hours are added to that end.
    ''' </summary>
    Private Function GetIntersection(ByVal mainStart As Date, _
                               ByVal mainEnd As Date, _
                               ByVal intervalStart As Date, _
                               ByVal intervalEnd As Date) As TimeSpan

        If mainStart >= mainEnd Then
            mainEnd += New TimeSpan(24, 0, 0)
        End If
        If intervalStart >= intervalEnd Then
            intervalEnd += New TimeSpan(24, 0, 0)
        End If
        ' Ranges that only touch, such as 8:00-8:08 and 8:08-8:16, give zero, so back-to-back tee
        ' times never conflict.
        If intervalStart >= mainEnd Or intervalEnd <= mainStart Then
            Return TimeSpan.Zero
        End If
        If intervalStart >= mainStart And intervalEnd <= mainEnd Then
            Return intervalEnd - intervalStart
        End If
        ' For partial overlap, the later start and the earlier end are kept. For example,
        ' 8:00-8:08 against 8:04-8:12 gives 8:04 to 8:08, which is 4 minutes.
        Dim s, e As Date
        s = intervalStart
        e = intervalEnd
        If intervalStart < mainStart Then
            s = mainStart
        End If
        If intervalEnd > mainEnd Then
            e = mainEnd
        End If
        Return e - s

    End Function

End Class
