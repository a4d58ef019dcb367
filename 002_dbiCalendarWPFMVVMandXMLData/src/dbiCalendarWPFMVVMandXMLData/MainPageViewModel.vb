Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports system.IO
Imports System.Windows

Namespace dbiCalendarWPFMVVMandXMLData

''' <summary>
''' Holds the calendar page's state as dependency properties that MainPage.xaml binds to the
''' calendar control's DateStart, DateEnd, SelectedView, Appointments and other members. It fills
''' the sample collections when constructed and runs the page events that MainPage forwards to it.
''' Because it inherits DependencyObject, every vm property keeps its value through GetValue and
''' SetValue rather than a backing field.
''' </summary>
Public Class MainPageViewModel
    Inherits DependencyObject

    Public Property selectedAppointment As Dbi.WPFControl.dbiCalendar.dbiAppointmentItem
    ''' <summary>
    ''' Set by AppButtonClick just before the detail window opens; ApptDetail.xaml binds its date
    ''' and time fields to appointment4Detail.Start, End, StartTime and EndTime through that
    ''' window's DataContext.
    ''' </summary>
    Public Property appointment4Detail As Dbi.WPFControl.dbiCalendar.dbiAppointmentItem
    Public Property contact4Detail As Dbi.WPFControl.dbiCalendar.dbiContactItem
    Public Property task4Detail As Dbi.WPFControl.dbiCalendar.dbiTaskItem
    Public Property location4Detail As Dbi.WPFControl.dbiCalendar.dbiLocationItem

#Region "Private collections used by the viewmodel but not bound to"
    ''' <summary>
    ''' Captured in dbiCalendarWPF1_Loaded; updateCalendarView and LoadFromDB read it, so both need
    ''' the control's Loaded event to have fired first.
    ''' </summary>
    Public Property mydbiCalendarWPF As Dbi.WPFControl.dbiCalendar.dbiCalendarWPF
#End Region

#Region "Properties needed by Calendar control"

    'Attache properties used in the MainPage.xaml to bind to dbiCalendarWPF control

#Region "Viewmodel"

    'Viewmodel controlled properties 


    Public Property vmSelectedView() As Dbi.WPFControl.dbiCalendar.enumViewType
        Get
            ' Returns the value from the DependencyProperty stored in vmSelectedViewProperty;
            ' updateCalendarView sets it to Days, Months or Years to match the chosen view
            ' setting.
            Return Me.GetValue(vmSelectedViewProperty)
        End Get
        Set(ByVal selectedView As Dbi.WPFControl.dbiCalendar.enumViewType)
            Me.SetValue(vmSelectedViewProperty, selectedView)
        End Set
    End Property
    ''' <summary>
    ''' The descriptor lives in a shared property that the first Sub New registers, since a name can
    ''' be registered only once for this type, so every getter and setter of this kind works only
    ''' after that first Sub New has assigned its descriptor.
    ''' </summary>
    Public Shared Property vmSelectedViewProperty As DependencyProperty

    Public Property vmViewSetting As String
        Get
            ' Holds the Tag text of the last view button pressed ("Day", "Work Week", "Week",
            ' "Week View" or "Month View"); NavigationButtonClick, the day header handler and
            ' updateCalendarView all branch on this exact text.
            Return Me.GetValue(vmViewSettingProperty)
        End Get
        Set(ByVal viewSetting As String)
            Me.SetValue(vmViewSettingProperty, viewSetting)
        End Set
    End Property
    Public Shared Property vmViewSettingProperty As DependencyProperty

    Public Property vmCalendarStart() As DateTime
        Get
            ' Bound to the control's DateStart; NavigationButtonClick and updateCalendarView move
            ' it together with vmCalendarEnd.
            Return Me.GetValue(vmCalendarStartProperty)
        End Get
        Set(ByVal calendarStartDay As DateTime)
            Me.SetValue(vmCalendarStartProperty, calendarStartDay)

        End Set
    End Property
    Public Shared Property vmCalendarStartProperty As DependencyProperty

    Public Property vmCalendarEnd() As DateTime
        Get
            ' Bound to the control's DateEnd; whenever it changes alongside vmCalendarStart, the
            ' setters run in an order that keeps it from falling before the start.
            Return Me.GetValue(vmCalendarEndProperty)
        End Get
        Set(ByVal calendarEndDay As DateTime)
            Me.SetValue(vmCalendarEndProperty, calendarEndDay)

        End Set
    End Property
    Public Shared Property vmCalendarEndProperty As DependencyProperty

    Public Property vmCalendarDate() As DateTime
        Get
            ' Bound to the control's CalendarDate; updateCalendarView uses it as the anchor date
            ' of each view, and NavigationButtonClick resets it to the new start after every move.
            Return Me.GetValue(vmCalendarDateProperty)
        End Get
        Set(ByVal calendarDate As DateTime)
            Me.SetValue(vmCalendarDateProperty, calendarDate)
        End Set
    End Property
    Public Shared Property vmCalendarDateProperty As DependencyProperty

    Public Property vmAppointments() As Dbi.WPFControl.dbiCalendar.dbiAppointmentItemCollection
        Get
            ' The collection held here is the instance created as the registered default;
            ' LoadAppointments clears and refills it in place and never assigns a new one.
            Return GetValue(vmAppointmentsProperty)
        End Get
        Set(ByVal value As Dbi.WPFControl.dbiCalendar.dbiAppointmentItemCollection)
            SetValue(vmAppointmentsProperty, value)
        End Set
    End Property
    Public Shared Property vmAppointmentsProperty As DependencyProperty

    Public Property vmContacts() As Dbi.WPFControl.dbiCalendar.dbiContactItemCollection
        Get
            Return GetValue(vmContactsProperty)
        End Get
        Set(ByVal value As Dbi.WPFControl.dbiCalendar.dbiContactItemCollection)
            SetValue(vmContactsProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Declared without an As clause, so it is typed Object, yet it still holds the
    ''' DependencyProperty that the constructor registers; the same holds for the other descriptors
    ''' below that lack a type.
    ''' </summary>
    Public Shared Property vmContactsProperty

    Public Property vmLocations() As Dbi.WPFControl.dbiCalendar.dbiLocationItemCollection
        Get
            Return GetValue(vmLocationsProperty)
        End Get
        Set(ByVal value As Dbi.WPFControl.dbiCalendar.dbiLocationItemCollection)
            SetValue(vmLocationsProperty, value)
        End Set
    End Property
    Public Shared Property vmLocationsProperty

    Public Property vmCustomAreas() As Dbi.WPFControl.dbiCalendar.dbiCustomAreaCollection
        Get
            Return GetValue(vmCustomAreasProperty)
        End Get
        Set(ByVal value As Dbi.WPFControl.dbiCalendar.dbiCustomAreaCollection)
            SetValue(vmCustomAreasProperty, value)
        End Set
    End Property
    Public Shared Property vmCustomAreasProperty

    Public Property vmTasks() As Dbi.WPFControl.dbiCalendar.dbiTaskItemCollection
        Get
            Return GetValue(vmTasksProperty)
        End Get
        Set(ByVal value As Dbi.WPFControl.dbiCalendar.dbiTaskItemCollection)
            SetValue(vmTasksProperty, value)
        End Set
    End Property
    Public Shared Property vmTasksProperty

    ''' <summary>
    ''' updateCalendarView sets 1, 5 or 7 columns for the Day, Work Week and Week settings and
    ''' leaves the value unchanged for Week View and Month View.
    ''' </summary>
    Public Property vmDayViewColumns() As Integer
        Get
            Return GetValue(vmDayViewColumnsProperty)
        End Get
        Set(ByVal value As Integer)
            SetValue(vmDayViewColumnsProperty, value)
        End Set
    End Property
    Public Shared Property vmDayViewColumnsProperty


    ''' <summary>
    ''' Made Visible by the three day-based view settings and Collapsed by Week View and Month View.
    ''' </summary>
    Public Property vmAllDayLabelVisibility() As Visibility
        Get
            Return GetValue(vmAllDayLabelVisibilityProperty)
        End Get
        Set(ByVal value As Visibility)
            SetValue(vmAllDayLabelVisibilityProperty, value)
        End Set
    End Property
    Public Shared Property vmAllDayLabelVisibilityProperty

    Public Property vmSaved2Database() As Boolean
        Get
            ' Starts from the Save2DB user setting, which the constructor passes in as the
            ' registered default.
            Return GetValue(vmSaved2DatabaseProperty)
        End Get
        Set(ByVal value As Boolean)
            SetValue(vmSaved2DatabaseProperty, value)
        End Set
    End Property
    Public Shared Property vmSaved2DatabaseProperty


#End Region

    ''' <summary>
    ''' Raised by NotifyPropertyChanged with the CLR property name each time a vm dependency
    ''' property changes value.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler

    Protected Sub NotifyPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' The change callback for every property registered in the constructor. It compares e.Property
    ''' by reference with each stored descriptor and raises PropertyChanged using the matching CLR
    ''' name. A property that is registered with this callback but has no line here raises nothing.
    ''' </summary>
    Private Shared Sub dbiCalendarPropertyChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        ' d is the instance whose value changed, so PropertyChanged is raised on that instance.
        Dim calendarView As MainPageViewModel = d
        If e.Property Is vmAppointmentsProperty Then calendarView.NotifyPropertyChanged("vmAppointments")
        If e.Property Is vmContactsProperty Then calendarView.NotifyPropertyChanged("vmContacts")
        If e.Property Is vmLocationsProperty Then calendarView.NotifyPropertyChanged("vmLocations")
        If e.Property Is vmCustomAreasProperty Then calendarView.NotifyPropertyChanged("vmCustomAreas")
        If e.Property Is vmTasksProperty Then calendarView.NotifyPropertyChanged("vmTasks")


        If e.Property Is vmSelectedViewProperty Then calendarView.NotifyPropertyChanged("vmSelectedView")
        If e.Property Is vmDayViewColumnsProperty Then calendarView.NotifyPropertyChanged("vmDayViewColumns")
        If e.Property Is vmCalendarStartProperty Then calendarView.NotifyPropertyChanged("vmCalendarStart")
        If e.Property Is vmCalendarEndProperty Then calendarView.NotifyPropertyChanged("vmCalendarEnd")
        If e.Property Is vmCalendarDateProperty Then calendarView.NotifyPropertyChanged("vmCalendarDate")
        If e.Property Is vmViewSettingProperty Then calendarView.NotifyPropertyChanged("vmViewSetting")

        If e.Property Is vmAllDayLabelVisibilityProperty Then calendarView.NotifyPropertyChanged("vmAllDayLabelVisibility")
        If e.Property Is vmSaved2DatabaseProperty Then calendarView.NotifyPropertyChanged("vmSaved2Database")
      
    End Sub

    ''' <summary>
    ''' Created once in dbiCalendarWPF1_Loaded, wrapping the calendar control; LoadFromDB and
    ''' Save2DB call it and would fail if it were still Nothing.
    ''' </summary>
    Private WithEvents myCalendarDB As dbiCalendarWPFDB.dbiCalendarWPFDB

    ''' <summary>
    ''' Viewmodel constructor
    ''' </summary>
    Sub New()
        '
        'Register custom properties with the DependencyPropertyManager
        '
        If vmSelectedViewProperty Is Nothing Then
            vmSelectedViewProperty = DependencyProperty.Register("vmSelectedView", GetType(Dbi.WPFControl.dbiCalendar.enumViewType), GetType(MainPageViewModel), New PropertyMetadata(CType(Nothing, Dbi.WPFControl.dbiCalendar.enumViewType), New PropertyChangedCallback(AddressOf dbiCalendarPropertyChanged)))
            ' Defaults the view setting to "Month View", which matches the month-long start and end
            ' defaults registered next.
            vmViewSettingProperty = DependencyProperty.Register("vmViewSetting", GetType(String), GetType(MainPageViewModel), New PropertyMetadata("Month View", New PropertyChangedCallback(AddressOf dbiCalendarPropertyChanged)))
            ' Defaults the start to the first day of the current month.
            vmCalendarStartProperty = DependencyProperty.Register("vmCalendarStart", GetType(DateTime), GetType(MainPageViewModel), New PropertyMetadata(New DateTime(Today.Year, Today.Month, 1), New PropertyChangedCallback(AddressOf dbiCalendarPropertyChanged)))
            ' Reads vmCalendarStart, so it must follow the line above. Example: for a start on the 1st
            ' of a month with 30 days, AddMonths(1) gives the 1st of the next month, AddDays(-1) gives
            ' the 30th, and the end becomes the 30th of the start's month.
            vmCalendarEndProperty = DependencyProperty.Register("vmCalendarEnd", GetType(DateTime), GetType(MainPageViewModel), New PropertyMetadata(New DateTime(vmCalendarStart.Year, vmCalendarStart.Month, vmCalendarStart.AddMonths(1).AddDays(-1).Date.Day), New PropertyChangedCallback(AddressOf dbiCalendarPropertyChanged)))
            ' Builds today's date at midnight from its tick count; Today already has a local Kind, so
            ' ToLocalTime leaves it unchanged.
            vmCalendarDateProperty = DependencyProperty.Register("vmCalendarDate", GetType(DateTime), GetType(MainPageViewModel), New PropertyMetadata(New DateTime(Today.ToLocalTime.Ticks), New PropertyChangedCallback(AddressOf dbiCalendarPropertyChanged)))
            ' Each collection default is one instance, created once with the registration and so
            ' shared by every view model; the Load methods fill these instances with Clear and Add
            ' rather than replacing them.
            vmAppointmentsProperty = DependencyProperty.Register("vmAppointments", GetType(Dbi.WPFControl.dbiCalendar.dbiAppointmentItemCollection), GetType(MainPageViewModel), New PropertyMetadata(New Dbi.WPFControl.dbiCalendar.dbiAppointmentItemCollection, New PropertyChangedCallback(AddressOf dbiCalendarPropertyChanged)))
            vmContactsProperty = DependencyProperty.Register("vmContacts", GetType(Dbi.WPFControl.dbiCalendar.dbiContactItemCollection), GetType(MainPageViewModel), New PropertyMetadata(New Dbi.WPFControl.dbiCalendar.dbiContactItemCollection, New PropertyChangedCallback(AddressOf dbiCalendarPropertyChanged)))
            vmLocationsProperty = DependencyProperty.Register("vmLocations", GetType(Dbi.WPFControl.dbiCalendar.dbiLocationItemCollection), GetType(MainPageViewModel), New PropertyMetadata(New Dbi.WPFControl.dbiCalendar.dbiLocationItemCollection, New PropertyChangedCallback(AddressOf dbiCalendarPropertyChanged)))
            vmCustomAreasProperty = DependencyProperty.Register("vmCustomAreas", GetType(Dbi.WPFControl.dbiCalendar.dbiCustomAreaCollection), GetType(MainPageViewModel), New PropertyMetadata(New Dbi.WPFControl.dbiCalendar.dbiCustomAreaCollection, New PropertyChangedCallback(AddressOf dbiCalendarPropertyChanged)))
            vmTasksProperty = DependencyProperty.Register("vmTasks", GetType(Dbi.WPFControl.dbiCalendar.dbiTaskItemCollection), GetType(MainPageViewModel), New PropertyMetadata(New Dbi.WPFControl.dbiCalendar.dbiTaskItemCollection, New PropertyChangedCallback(AddressOf dbiCalendarPropertyChanged)))
            ' One day column fits the month view that the view setting selects by default.
            vmDayViewColumnsProperty = DependencyProperty.Register("vmDayViewColumns", GetType(Integer), GetType(MainPageViewModel), New PropertyMetadata(1, New PropertyChangedCallback(AddressOf dbiCalendarPropertyChanged)))
            ' Collapsed by default, matching what updateCalendarView sets for Month View.
            vmAllDayLabelVisibilityProperty = DependencyProperty.Register("vmAllDayLabelVisibility", GetType(Visibility), GetType(MainPageViewModel), New PropertyMetadata(Visibility.Collapsed, New PropertyChangedCallback(AddressOf dbiCalendarPropertyChanged)))
            ' My.Settings("Save2DB") returns an Object; the settings file defines it as a Boolean
            ' whose default is True.
            vmSaved2DatabaseProperty = DependencyProperty.Register("vmSaved2Database", GetType(Boolean), GetType(MainPageViewModel), New PropertyMetadata(My.Settings("Save2DB"), New PropertyChangedCallback(AddressOf dbiCalendarPropertyChanged)))
        End If

        '
        'Load up the appointments.
        '

        LoadContacts()
        LoadTasks()
        LoadLocations()
        ' Must run last, because LoadAppointments indexes vmContacts(0), (2) and (3),
        ' vmLocations(0) and (2), and vmTasks(0) and (1), so these collections must already hold
        ' at least 4, 3 and 2 items.
        LoadAppointments()
    End Sub

    ''' <summary>
    ''' Keeps the loaded calendar control and creates the XML database helper for it.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub dbiCalendarWPF1_Loaded(sender As Object, e As RoutedEventArgs)
        ' The sender is the calendar control that raised Loaded; it is kept so later calls can
        ' read DateStart, DateEnd and Appointments.
        mydbiCalendarWPF = sender
        ' The guard keeps a second Loaded event, such as after the page is reloaded, from
        ' replacing the database helper; only the control reference is refreshed.
        If myCalendarDB Is Nothing Then
            myCalendarDB = New dbiCalendarWPFDB.dbiCalendarWPFDB(mydbiCalendarWPF, "")
            myCalendarDB.SaveCompleteMessage = True
            myCalendarDB.LoadCompleteMessage = True
        End If

    End Sub
    ''' <summary>
    ''' This sets the text of each day header according to the current calendar view
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub dbiCalendarWPF1_BeforeUserDrawnDayHeader(sender As Object, e As Dbi.WPFControl.dbiCalendar.BeforeUserDrawnDayHeaderEventArgs)
        ' Only the "Week" setting gets the short form, for example "Mon Mar 04" rather than
        ' "Monday March 04"; Work Week and every other setting use the long form. Day and month
        ' names follow the current culture.
        If vmViewSetting = "Week" Then
            e.Text = e.Date.ToString("ddd MMM dd")
        Else
            e.Text = e.Date.ToString("dddd MMMM dd")
        End If

    End Sub
    ''' <summary>
    ''' This handles changing the viewing date range when the calendar view selection button is clicked
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub SetCalendarView(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' The sender is one of the five view buttons in MainPage.xaml, whose Tag holds the view
        ' setting text.
        Dim tempButton As Controls.Button = sender
        ' Stored before the range update so that later navigation and day header drawing see the
        ' new setting.
        vmViewSetting = tempButton.Tag
        Me.updateCalendarView(vmViewSetting)
    End Sub
    ''' <summary>
    ''' This navigates the calendar when the previous/next buttons are clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub NavigationButtonClick(ByVal sender As Object, ByVal e As Dbi.WPFControl.dbiCalendar.NavigationButtonClickEventArgs)
        ' NextButton moves the range later, and any other value moves it earlier. In each
        ' branch, the side that moves first is the one that widens the range, so the start never
        ' passes the end between the two assignments. A setting not listed leaves the range as it
        ' was.
        Select Case vmViewSetting
            Case "Day"      'We are showing a one day in the day view 
                If e.Button = Dbi.WPFControl.dbiCalendar.enumNavigationButton.NextButton Then
                    ' Day view: the end moves forward one day, and the start then snaps to it, so
                    ' both hold the same single day.
                    vmCalendarEnd = vmCalendarEnd.AddDays(1)
                    vmCalendarStart = vmCalendarEnd
                Else
                    vmCalendarStart = vmCalendarStart.AddDays(-1)
                    vmCalendarEnd = vmCalendarStart
                End If
            Case "Work Week"      'We arre showing a work week (M-F) in the day view
                If e.Button = Dbi.WPFControl.dbiCalendar.enumNavigationButton.NextButton Then
                    ' Work Week, Week and Week View all shift both ends by exactly seven days, so
                    ' the weekday alignment that updateCalendarView set is kept.
                    vmCalendarEnd = vmCalendarEnd.AddDays(7)
                    vmCalendarStart = vmCalendarStart.AddDays(7)
                Else
                    vmCalendarStart = vmCalendarStart.AddDays(-7)
                    vmCalendarEnd = vmCalendarEnd.AddDays(-7)
                End If
            Case "Week"       'We are showing a full week (7 days) in the day view
                If e.Button = Dbi.WPFControl.dbiCalendar.enumNavigationButton.NextButton Then
                    vmCalendarEnd = vmCalendarEnd.AddDays(7)
                    vmCalendarStart = vmCalendarStart.AddDays(7)
                Else
                    vmCalendarStart = vmCalendarStart.AddDays(-7)
                    vmCalendarEnd = vmCalendarEnd.AddDays(-7)
                End If
            Case "Week View"   'We are showing start/end times for each day in the month view
                If e.Button = Dbi.WPFControl.dbiCalendar.enumNavigationButton.NextButton Then
                    vmCalendarEnd = vmCalendarEnd.AddDays(7)
                    vmCalendarStart = vmCalendarStart.AddDays(7)
                Else
                    vmCalendarStart = vmCalendarStart.AddDays(-7)
                    vmCalendarEnd = vmCalendarEnd.AddDays(-7)
                End If
            Case "Month View"    'We are showing just the month in the month view
                If e.Button = Dbi.WPFControl.dbiCalendar.enumNavigationButton.NextButton Then
                    ' Computed from the old start before that start moves. Example: a start on the
                    ' 1st of one month gives an end of the day before the 1st two months later,
                    ' which is the last day of the next month; the start then moves to the 1st of
                    ' that next month.
                    vmCalendarEnd = vmCalendarStart.AddMonths(2).AddDays(-1)
                    vmCalendarStart = vmCalendarStart.AddMonths(1)
                Else
                    vmCalendarStart = vmCalendarStart.AddMonths(-1)
                    ' After the start moves back a month, the end becomes the day before the
                    ' following 1st. For example, stepping back into February gives an end of the
                    ' 28th or 29th, depending on the year.
                    vmCalendarEnd = vmCalendarStart.AddMonths(1).AddDays(-1)
                End If
        End Select
        ' Keeps the anchor date inside the new range, so a later view switch starts from the
        ' visible period.
        vmCalendarDate = vmCalendarStart
    End Sub
    ''' <summary>
    ''' This receives a request from the calendar control to launch a dbiApptDetail window for adding a new appointment or editing an existing apppointment.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub AppButtonClick(ByVal sender As Object, ByVal e As Dbi.WPFControl.dbiCalendar.AppButtonClickEventArgs)
        ' A new window is built for every request and shown modally, so ShowDialog blocks until
        ' the user closes it.
        Dim apptWin As New ApptDetail
        ' Set before DataContext is assigned, so the window's appointment4Detail bindings resolve
        ' to this appointment.
        appointment4Detail = e.Appointment
        apptWin.DataContext = Me
        apptWin.calendarContacts = vmContacts
        apptWin.calendarLocations = vmLocations
        apptWin.allAppointments = vmAppointments
        apptWin.calendarTasks = vmTasks
        apptWin.WindowStartupLocation = WindowStartupLocation.CenterScreen
        apptWin.ShowDialog()
    End Sub

    Public Shared Function getLocation(ByVal city2Get As String, ByVal locations2Use As Dbi.WPFControl.dbiCalendar.dbiLocationItemCollection) As Dbi.WPFControl.dbiCalendar.dbiLocationItem
        ' Filters by exact City equality, which is case-sensitive under Visual Basic's default
        ' binary comparison, and returns the first match. With an empty collection or no match,
        ' Count is 0 and the result is Nothing.
        Dim theLocation As IEnumerable(Of Dbi.WPFControl.dbiCalendar.dbiLocationItem) = (From allLocations As Dbi.WPFControl.dbiCalendar.dbiLocationItem In locations2Use Where allLocations.City = city2Get Select allLocations)
        If theLocation.Count > 0 Then
            getLocation = theLocation.ElementAtOrDefault(0)
        Else
            getLocation = Nothing
        End If
    End Function

    Public Function getContact(ByVal city2Get As String) As Dbi.WPFControl.dbiCalendar.dbiContactItem
        ' Matches contacts on their City field despite the parameter name. With the sample data,
        ' "Winston" returns the Bill Thomas contact, while an unknown city returns Nothing.
        Dim theContact As IEnumerable(Of Dbi.WPFControl.dbiCalendar.dbiContactItem) = (From allContacts As Dbi.WPFControl.dbiCalendar.dbiContactItem In vmContacts Where allContacts.City = city2Get Select allContacts)
        If theContact.Count > 0 Then
            getContact = theContact.ElementAtOrDefault(0)
        Else
            getContact = Nothing
        End If

    End Function
    Public Sub LoadFromDB()
        '
        'Load from the XML 'fake' database
        '
        Dim openEx As Exception = Nothing
        ' LoadAllFromXMLDB reports failure by returning the exception rather than throwing it, and
        ' returns Nothing on success.
        openEx = myCalendarDB.LoadAllFromXMLDB()
        If openEx IsNot Nothing Then
            MessageBox.Show(openEx.Message & vbCrLf & vbCrLf & "Loading demo data.")
            ' On failure, the demo locations, contacts and appointments are rebuilt, while the
            ' task list keeps its current items.
            LoadLocations()
            LoadContacts()
            LoadAppointments()
        End If
        '
        ' Adjust the start date to make sure we can see all appointments by finding the very first appointment 
        ' from the appointment collection.
        '
        Dim curStartDate As Date = today
        For Each apt As Dbi.WPFControl.dbiCalendar.dbiAppointmentItem In mydbiCalendarWPF.Appointments
            If apt.Start.Date < curStartDate Then
                curStartDate = apt.Start.Date
            End If
        Next

        ' Recomputes the visible range for the current view setting after the load, anchored on
        ' the earliest day found above.
        vmCalendarDate = curStartDate
        updateCalendarView(vmViewSetting)

    End Sub
    Public Sub Save2DB()
        ' Save appointments of the calendar to the database.
        Dim saveEx As Exception = Nothing
        ' Like loading, saving returns an exception on failure instead of throwing it.
        saveEx = myCalendarDB.SaveAll2XMLDB()
        If saveEx IsNot Nothing Then
            MessageBox.Show(saveEx.Message)
        Else
            ' The user setting is written and persisted only after a save succeeds; a failed save
            ' leaves it unchanged.
            My.Settings("Save2DB") = True
            My.Settings.Save()
        End If
    End Sub
    Public Sub ProductPageLink_RequestNavigate(ByVal sender As Object, ByVal e As System.Windows.Navigation.RequestNavigateEventArgs)
        ' Hands the link's absolute URI to the operating system shell to open.
        Process.Start(New System.Diagnostics.ProcessStartInfo(e.Uri.AbsoluteUri))
        ' Marks the event handled so the page's hosting navigation does not also act on the link.
        e.Handled = True
    End Sub

#End Region

#Region "Private sample data"

    ''' <summary>
    ''' Load simple contact data.  Typically this would come from the database of your software.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadContacts()
        ' Clearing first lets this run again without duplicating entries. LoadAppointments depends
        ' on this insertion order, because index 0 is Alan Davidson, 2 is Susan Richards and 3 is
        ' Charles Upton.
        vmContacts.Clear()
        Dim tempContact As New Dbi.WPFControl.dbiCalendar.dbiContactItem
        tempContact.FirstName = "Alan"
        tempContact.LastName = "Davidson"
        ' Title is the text that the detail window's contact list shows; for this entry it becomes
        ' "Mr.Alan Davidson".
        tempContact.Title = "Mr." & tempContact.FirstName & " " & tempContact.LastName
        tempContact.Address = "123 Main Street"
        tempContact.City = "Oldtown"
        tempContact.State = "Ohio"
        tempContact.CompanyName = "Acme Plastics Inc."
        vmContacts.Add(tempContact)
        tempContact = New Dbi.WPFControl.dbiCalendar.dbiContactItem
        tempContact.FirstName = "Bill"
        tempContact.LastName = "Thomas"
        tempContact.Title = "Mr." & tempContact.FirstName & " " & tempContact.LastName
        tempContact.Address = "7-435 Lakeside Street"
        tempContact.City = "Winston"
        tempContact.State = "Alabama"
        tempContact.CompanyName = "Johnson Tools Inc."
        vmContacts.Add(tempContact)
        tempContact = New Dbi.WPFControl.dbiCalendar.dbiContactItem
        tempContact.FirstName = "Susan"
        tempContact.LastName = "Richards"
        tempContact.Title = "Ms." & tempContact.FirstName & " " & tempContact.LastName
        tempContact.Address = "445 Conway Avenue"
        tempContact.City = "Calista"
        tempContact.State = "California"
        tempContact.CompanyName = "Western Brothers"
        vmContacts.Add(tempContact)
        tempContact = New Dbi.WPFControl.dbiCalendar.dbiContactItem
        tempContact.FirstName = "Charles"
        tempContact.LastName = "Upton"
        tempContact.Title = "Mr." & tempContact.FirstName & " " & tempContact.LastName
        tempContact.Address = "66 Mainway Boulevard"
        tempContact.City = "Littleston"
        tempContact.State = "Colorado"
        tempContact.CompanyName = "Littleston Outfitters"
        vmContacts.Add(tempContact)
        tempContact = New Dbi.WPFControl.dbiCalendar.dbiContactItem
        tempContact.FirstName = "Candice"
        tempContact.LastName = "Everton"
        tempContact.Title = "Mrs." & tempContact.FirstName & " " & tempContact.LastName
        tempContact.Address = "957 Waterlee Street"
        tempContact.City = "Arssetta"
        tempContact.State = "Texas"
        tempContact.CompanyName = "Williams and Harvard Inc."
        vmContacts.Add(tempContact)
        tempContact = New Dbi.WPFControl.dbiCalendar.dbiContactItem
        tempContact.FirstName = "David"
        tempContact.LastName = "Collins"
        tempContact.Title = "Mr." & tempContact.FirstName & " " & tempContact.LastName
        tempContact.Address = "638 Uptown Road"
        tempContact.City = "Marshall"
        tempContact.State = "Wisconsin"
        tempContact.CompanyName = "Leverin and Sons Inc."
        vmContacts.Add(tempContact)
        tempContact = New Dbi.WPFControl.dbiCalendar.dbiContactItem
        tempContact.FirstName = "Earl"
        tempContact.LastName = "Bailey"
        tempContact.Title = "Mr." & tempContact.FirstName & " " & tempContact.LastName
        tempContact.Address = "67 Capital Avenue"
        tempContact.City = "Pipeville"
        tempContact.State = "Maryland"
        tempContact.CompanyName = "Davidson Electric"
        vmContacts.Add(tempContact)
    End Sub
    ''' <summary>
    ''' Load simple task data.  Typically this would come from the database of your software.  
    ''' These represent basic types of tasks like Sales Calls, Meetings, Training, Appointments.
    ''' </summary>
    Private Sub LoadTasks()
        ' Each task is inserted at index 0, so the final order is reversed: Sales Call, Project
        ' Planning, Departmental Meeting, Personal Appointment. LoadAppointments therefore
        ' attaches Sales Call and Project Planning.
        vmTasks.Clear()
        Dim tempTask = New Dbi.WPFControl.dbiCalendar.dbiTaskItem("Personal Appointment")
        vmTasks.Insert(0, tempTask)
        tempTask = New Dbi.WPFControl.dbiCalendar.dbiTaskItem("Departmental Meeting")
        vmTasks.Insert(0, tempTask)
        tempTask = New Dbi.WPFControl.dbiCalendar.dbiTaskItem("Project Planning")
        vmTasks.Insert(0, tempTask)
        tempTask = New Dbi.WPFControl.dbiCalendar.dbiTaskItem("Sales Call")
        vmTasks.Insert(0, tempTask)
    End Sub

    ''' <summary>
    ''' Load simple location data.  Typically this would come from the database of your software.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadLocations()
        ' Cleared before filling; index 0 is "Location 1" and index 2 is "Location 3", the two
        ' that LoadAppointments attaches. None of these entries sets City, so a city lookup with
        ' getLocation finds none of them.
        vmLocations.Clear()
        Dim tempLocation As New Dbi.WPFControl.dbiCalendar.dbiLocationItem("Location 1")
        tempLocation.Address = "1st Floor, Building 1000"
        tempLocation.Address2 = "Room 100"
        vmLocations.Add(tempLocation)
        tempLocation = New Dbi.WPFControl.dbiCalendar.dbiLocationItem("Location 2")
        tempLocation.Address = "2nd Floor, Building 2000"
        tempLocation.Address2 = "Room 200"
        vmLocations.Add(tempLocation)
        tempLocation = New Dbi.WPFControl.dbiCalendar.dbiLocationItem("Location 3")
        tempLocation.Address = "3rd Floor, Building 3000"
        tempLocation.Address2 = "Room 300"
        vmLocations.Add(tempLocation)
        tempLocation = New Dbi.WPFControl.dbiCalendar.dbiLocationItem("Location 4")
        tempLocation.Address = "4th Floor, Building 4000"
        tempLocation.Address2 = "Room 400"
        vmLocations.Add(tempLocation)
    End Sub

    ''' <summary>
    ''' Load simple tasks into the calendar control.  Typically this information would come from either the database of the software or from a web service.
    ''' </summary>
    ''' <remarks>This is done for testing purposes only.</remarks>
    Private Sub LoadAppointments()
        Dim i As Integer = 0
        vmAppointments.Clear()
        ' Runs for i = 0, 1 and 2, creating three appointments on each of today and the next two
        ' days, nine in all. Each hour offset grows by i, so on day 2 the three appointments run
        ' 10:00–11:00, 12:00–13:00 and 15:00–16:00.
        While i <= 2
            Dim thisAppt As New Dbi.WPFControl.dbiCalendar.dbiAppointmentItem((Date.Today.AddDays(i)).AddHours(8 + i), (Date.Today.AddDays(i)).AddHours(9 + i), "Appointment 1")
            ' Only "Appointment 1" gets contacts, locations and tasks, and only it is flagged as
            ' an all-day event.
            thisAppt.Contacts.Add(vmContacts(0))
            thisAppt.Contacts.Add(vmContacts(2))
            thisAppt.Contacts.Add(vmContacts(3))
            thisAppt.Locations.Add(vmLocations(0))
            thisAppt.Locations.Add(vmLocations(2))
            thisAppt.Tasks.Add(vmTasks(0))
            thisAppt.Tasks.Add(vmTasks(1))
            thisAppt.AllDayEvent = True
            vmAppointments.Add(thisAppt)
            thisAppt = New Dbi.WPFControl.dbiCalendar.dbiAppointmentItem((Date.Today.AddDays(i)).AddHours(10 + i), (Date.Today.AddDays(i)).AddHours(11 + i), "Appointment 2")
            vmAppointments.Add(thisAppt)
            thisAppt = New Dbi.WPFControl.dbiCalendar.dbiAppointmentItem((Date.Today.AddDays(i)).AddHours(13 + i), (Date.Today.AddDays(i)).AddHours(14 + i), "Appointment 3")
            vmAppointments.Add(thisAppt)
            i = i + 1
        End While


    End Sub

#End Region

#Region "Shared calendar support functions"


    ''' <summary>
    ''' Returns the first Monday of the week for the week the specified date is in
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getFirstMonday(ByVal dateInWeek As Date) As Date
        ' Treats Monday as the first day of the week, and keeps any time-of-day component.
        ' Example: a Wednesday walks back two days, a Monday comes back unchanged, and a Sunday
        ' moves forward to the next day, so a Sunday maps to the following week's Monday.
        getFirstMonday = dateInWeek
        If getFirstMonday.DayOfWeek = DayOfWeek.Sunday Then
            getFirstMonday = dateInWeek.AddDays(1)
        Else
            While getFirstMonday.DayOfWeek <> DayOfWeek.Monday
                getFirstMonday = getFirstMonday.AddDays(-1)
            End While
        End If
    End Function
    ''' <summary>
    ''' Change the calendar display to the desired calendar view Day/Work Week/Week/Month/Work Month
    ''' </summary>
    ''' <param name="viewSetting">Calendar view Day/Work Week/Week/Month/Work Month</param>
    ''' <remarks></remarks>
    Private Sub updateCalendarView(ByVal viewSetting As String)
        ' Starting from the control's current range means a setting not listed in the Select Case
        ' reassigns that same range. This read needs mydbiCalendarWPF to be set, so it requires
        ' the control's Loaded event to have run.
        Dim curStart As Date = mydbiCalendarWPF.DateStart
        Dim curEnd As Date = mydbiCalendarWPF.DateEnd
        Select Case (viewSetting)
            Case "Day" 'Change to day view display mode
                vmSelectedView = Dbi.WPFControl.dbiCalendar.enumViewType.Days
                curStart = vmCalendarDate
                curEnd = vmCalendarDate
                vmDayViewColumns = 1
                vmAllDayLabelVisibility = Windows.Visibility.Visible
            Case "Work Week" 'Change to work week (M-F) display mode in day view
                vmSelectedView = Dbi.WPFControl.dbiCalendar.enumViewType.Days
                curStart = getFirstMonday(vmCalendarDate)
                ' A Monday start plus 4 days ends on Friday, matching 5 day columns.
                curEnd = curStart.AddDays(4)
                vmDayViewColumns = 5
                vmAllDayLabelVisibility = Windows.Visibility.Visible
            Case "Week" 'Change to week(7) display mode in day view
                vmSelectedView = Dbi.WPFControl.dbiCalendar.enumViewType.Days
                curStart = getFirstMonday(vmCalendarDate)
                ' A Monday start plus 6 days ends on Sunday, matching 7 day columns.
                curEnd = curStart.AddDays(6)
                vmDayViewColumns = 7
                vmAllDayLabelVisibility = Windows.Visibility.Visible
            Case "Week View" 'Change to month view display mode
                vmSelectedView = Dbi.WPFControl.dbiCalendar.enumViewType.Months
                ' Week View shows the same Monday-to-Sunday span in the Months view type and does
                ' not change the day column count.
                curStart = getFirstMonday(vmCalendarDate)
                curEnd = curStart.AddDays(6)
                vmAllDayLabelVisibility = Windows.Visibility.Collapsed
            Case "Month View" 'Change to work month display mode (M-F)
                vmSelectedView = Dbi.WPFControl.dbiCalendar.enumViewType.Years
                ' Moves back to the 1st of the month. Example: on the 17th, AddDays(-17 + 1)
                ' subtracts 16 days to reach the 1st. The next line then ends the range on the
                ' month's last day.
                curStart = vmCalendarDate.AddDays(vmCalendarDate.Day * -1 + 1)
                curEnd = curStart.AddMonths(1).AddDays(-1)
                vmAllDayLabelVisibility = Windows.Visibility.Collapsed
        End Select
        ' If the new range lies wholly before the old start, the start is written first; otherwise
        ' the end is. Either order keeps the start from ever coming after the end between the two
        ' bound updates.
        If curEnd < vmCalendarStart Then
            vmCalendarStart = curStart
            vmCalendarEnd = curEnd
        Else
            vmCalendarEnd = curEnd
            vmCalendarStart = curStart
        End If

    End Sub

#End Region


End Class
End Namespace
