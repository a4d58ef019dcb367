' Stand-in for the calendar control that the six programs are written for. The real control is a
' renderer that no registry serves; this one holds the calendar's data and settings, raises the
' events that follow from its settings, and draws nothing.

Public Class dbiCalendarWPF
    Inherits Control

#Region "Dependency properties (bound by 002's MainPage.xaml)"

    Public Shared ReadOnly SelectedViewProperty As DependencyProperty = DependencyProperty.Register("SelectedView", GetType(enumViewType), GetType(dbiCalendarWPF), New PropertyMetadata(enumViewType.Day))
    Public Shared ReadOnly ToolbarProperty As DependencyProperty = DependencyProperty.Register("Toolbar", GetType(String), GetType(dbiCalendarWPF))
    Public Shared ReadOnly DateStartProperty As DependencyProperty = DependencyProperty.Register("DateStart", GetType(DateTime), GetType(dbiCalendarWPF), New PropertyMetadata(DateTime.Today))
    Public Shared ReadOnly DateEndProperty As DependencyProperty = DependencyProperty.Register("DateEnd", GetType(DateTime), GetType(dbiCalendarWPF), New PropertyMetadata(DateTime.Today))
    Public Shared ReadOnly CalendarDateProperty As DependencyProperty = DependencyProperty.Register("CalendarDate", GetType(DateTime), GetType(dbiCalendarWPF), New PropertyMetadata(DateTime.Today))
    Public Shared ReadOnly AppointmentsProperty As DependencyProperty = DependencyProperty.Register("Appointments", GetType(dbiAppointmentItemCollection), GetType(dbiCalendarWPF))
    Public Shared ReadOnly ContactsProperty As DependencyProperty = DependencyProperty.Register("Contacts", GetType(dbiContactItemCollection), GetType(dbiCalendarWPF))
    Public Shared ReadOnly LocationsProperty As DependencyProperty = DependencyProperty.Register("Locations", GetType(dbiLocationItemCollection), GetType(dbiCalendarWPF))
    Public Shared ReadOnly CustomAreasProperty As DependencyProperty = DependencyProperty.Register("CustomAreas", GetType(dbiCustomAreaCollection), GetType(dbiCalendarWPF))
    Public Shared ReadOnly TasksProperty As DependencyProperty = DependencyProperty.Register("Tasks", GetType(dbiTaskItemCollection), GetType(dbiCalendarWPF))
    Public Shared ReadOnly DayVisibleColumnsProperty As DependencyProperty = DependencyProperty.Register("DayVisibleColumns", GetType(Integer), GetType(dbiCalendarWPF), New PropertyMetadata(1))
    Public Shared ReadOnly AllDayLabelVisibilityProperty As DependencyProperty = DependencyProperty.Register("AllDayLabelVisibility", GetType(Visibility), GetType(dbiCalendarWPF), New PropertyMetadata(Visibility.Visible))

    Public Property SelectedView As enumViewType
        Get
            Return CType(GetValue(SelectedViewProperty), enumViewType)
        End Get
        Set(value As enumViewType)
            SetValue(SelectedViewProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The code's name for SelectedView.
    ''' </summary>
    Public Property ViewType As enumViewType
        Get
            Return SelectedView
        End Get
        Set(value As enumViewType)
            SelectedView = value
        End Set
    End Property

    Public Property Toolbar As String
        Get
            Return CStr(GetValue(ToolbarProperty))
        End Get
        Set(value As String)
            SetValue(ToolbarProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' First and last day of the range that the calendar shows.
    ''' </summary>
    Public Property DateStart As DateTime
        Get
            Return CDate(GetValue(DateStartProperty))
        End Get
        Set(value As DateTime)
            SetValue(DateStartProperty, value)
        End Set
    End Property

    Public Property DateEnd As DateTime
        Get
            Return CDate(GetValue(DateEndProperty))
        End Get
        Set(value As DateTime)
            SetValue(DateEndProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The focused date.
    ''' </summary>
    Public Property CalendarDate As DateTime
        Get
            Return CDate(GetValue(CalendarDateProperty))
        End Get
        Set(value As DateTime)
            SetValue(CalendarDateProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The code's name for CalendarDate.
    ''' </summary>
    Public Property [Date] As DateTime
        Get
            Return CalendarDate
        End Get
        Set(value As DateTime)
            CalendarDate = value
        End Set
    End Property

    Public Property Appointments As dbiAppointmentItemCollection
        Get
            Return CType(GetValue(AppointmentsProperty), dbiAppointmentItemCollection)
        End Get
        Set(value As dbiAppointmentItemCollection)
            SetValue(AppointmentsProperty, value)
        End Set
    End Property

    Public Property Contacts As dbiContactItemCollection
        Get
            Return CType(GetValue(ContactsProperty), dbiContactItemCollection)
        End Get
        Set(value As dbiContactItemCollection)
            SetValue(ContactsProperty, value)
        End Set
    End Property

    Public Property Locations As dbiLocationItemCollection
        Get
            Return CType(GetValue(LocationsProperty), dbiLocationItemCollection)
        End Get
        Set(value As dbiLocationItemCollection)
            SetValue(LocationsProperty, value)
        End Set
    End Property

    Public Property CustomAreas As dbiCustomAreaCollection
        Get
            Return CType(GetValue(CustomAreasProperty), dbiCustomAreaCollection)
        End Get
        Set(value As dbiCustomAreaCollection)
            SetValue(CustomAreasProperty, value)
        End Set
    End Property

    Public Property Tasks As dbiTaskItemCollection
        Get
            Return CType(GetValue(TasksProperty), dbiTaskItemCollection)
        End Get
        Set(value As dbiTaskItemCollection)
            SetValue(TasksProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Number of columns that the day view shows.
    ''' </summary>
    Public Property DayVisibleColumns As Integer
        Get
            Return CInt(GetValue(DayVisibleColumnsProperty))
        End Get
        Set(value As Integer)
            SetValue(DayVisibleColumnsProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The code's name for DayVisibleColumns.
    ''' </summary>
    Public Property DayColumns As Integer
        Get
            Return DayVisibleColumns
        End Get
        Set(value As Integer)
            DayVisibleColumns = value
        End Set
    End Property

    Public Property AllDayLabelVisibility As Visibility
        Get
            Return CType(GetValue(AllDayLabelVisibilityProperty), Visibility)
        End Get
        Set(value As Visibility)
            SetValue(AllDayLabelVisibilityProperty, value)
        End Set
    End Property

#End Region

#Region "Settings"

    Public Property DateFormatString As String
    Public Property TimeFormatString As String
    ''' <summary>
    ''' First and last minute after midnight that the day view shows.
    ''' </summary>
    Public Property TimeStart As Integer
    Public Property TimeEnd As Integer = 1440
    Public Property MinOnTime As DateTime
    Public Property MaxOnTime As DateTime
    Public Property CalendarColumns As Integer = 1
    Public Property NavigationArea As Boolean = True
    Public Property IsUnboundMode As Boolean
    Public Property ShowConfirmationOnCopy As Boolean
    Public Property ShowConfirmationOnMove As Boolean
    Public Property ShowConfirmationOnResize As Boolean
    Public Property AddAppointmentPrompt As Boolean = True
    Public Property ContextMenus As Boolean
    Public Property AppointmentShadows As Boolean
    Public Property AppButton As Boolean
    Public Property AppInfoDisplayLocation As Boolean
    Public Property AppInfoDisplayTime As Boolean = True
    Public Property AppointmentRightMargin As Double
    Public Property TaskBarWidth As Double
    Public Property DateHeaderFontSize As Double = 14.0
    Public Property TitleForeground As Brush = New SolidColorBrush(Colors.Black)
    Public Property PrintTitle As String = ""
    Public Property PrintSubTitle As String = ""
    Public Property PrintTitleAlign As TextAlignment = TextAlignment.Center
    Public Property PrintReportType As enumPrintReportType = enumPrintReportType.Current

    Public ReadOnly Property ColumnTypes As dbiColumnTypeCollection
    Public ReadOnly Property SelectedDates As ObservableCollection(Of DateTime)
    Public ReadOnly Property Images As List(Of ImageSource)
    Public ReadOnly Property WeekendDays As List(Of DayOfWeek)

    Private _appointmentType As enumAppointmentType
    Private _groupType As enumGroupType

    ''' <summary>
    ''' What the day view's columns stand for.
    ''' </summary>
    Public Property AppointmentType As enumAppointmentType
        Get
            Return _appointmentType
        End Get
        Set(value As enumAppointmentType)
            If value <> _appointmentType Then
                _appointmentType = value
                RaiseEvent AppointmentTypeChanged(Me, New AppointmentTypeChangedEventArgs With {.AppointmentType = value})
            End If
        End Set
    End Property

    Public Property GroupType As enumGroupType
        Get
            Return _groupType
        End Get
        Set(value As enumGroupType)
            If value <> _groupType Then
                _groupType = value
                RaiseEvent GroupTypeChanged(Me, New GroupTypeChangedEventArgs With {.GroupType = value})
            End If
        End Set
    End Property

#End Region

#Region "Events"

    Public Event ViewTypeChanged As EventHandler(Of ViewTypeChangedEventArgs)
    Public Event AppointmentTypeChanged As EventHandler(Of AppointmentTypeChangedEventArgs)
    Public Event GroupTypeChanged As EventHandler(Of GroupTypeChangedEventArgs)

    ' Raised by the real control from its drawing and mouse handling; declared here only.
    Public Event NavigationButtonClick As EventHandler(Of NavigationButtonClickEventArgs)
    Public Event AppButtonClick As EventHandler(Of AppButtonClickEventArgs)
    Public Event AppointmentClick As EventHandler(Of AppointmentClickEventArgs)
    Public Event BeforeAppointmentAdd As EventHandler(Of BeforeAppointmentAddEventArgs)
    Public Event BeforeAppointmentChange As EventHandler(Of BeforeAppointmentChangeEventArgs)
    Public Event AfterAppointmentChange As EventHandler(Of AfterAppointmentChangeEventArgs)
    Public Event AfterAppointmentUnselect As EventHandler(Of AfterAppointmentUnselectEventArgs)
    Public Event BeforeContextMenuAppointmentChange As EventHandler(Of BeforeContextMenuAppointmentChangeEventArgs)
    Public Event AfterContextMenuAppointmentChange As EventHandler(Of AfterContextMenuAppointmentChangeEventArgs)
    Public Event BeforeTimeSelect As EventHandler(Of BeforeTimeSelectEventArgs)
    Public Event AfterTimeBlockSelect As EventHandler(Of AfterTimeBlockSelectEventArgs)
    Public Event WeekSummaryClick As EventHandler(Of WeekSummaryClickEventArgs)
    Public Event BeforePaintTitle As EventHandler(Of BeforePaintTitleEventArgs)
    Public Event BeforeUserDrawnNavigationArea As EventHandler(Of BeforeUserDrawnNavigationAreaEventArgs)
    Public Event BeforeUserDrawnDayHeader As EventHandler(Of BeforeUserDrawnDayHeaderEventArgs)
    Public Event BeforeUserDrawnAppointment As EventHandler(Of BeforeUserDrawnAppointmentEventArgs)
    Public Event BeforeUserDrawnWeekSummary As EventHandler(Of BeforeUserDrawnWeekSummaryEventArgs)
    Public Event AfterUserDrawnAppointment As EventHandler(Of AfterUserDrawnAppointmentEventArgs)
    Public Event AfterUserDrawnDayHeader As EventHandler(Of AfterUserDrawnDayHeaderEventArgs)
    Public Event AfterUserDrawnDayViewCell As EventHandler(Of AfterUserDrawnDayViewCellEventArgs)
    Public Event AfterUserDrawnDate As EventHandler(Of AfterUserDrawnDateEventArgs)

#End Region

    Public Sub New()
        ' Every calendar gets collections of its own.
        Appointments = New dbiAppointmentItemCollection
        Contacts = New dbiContactItemCollection
        Locations = New dbiLocationItemCollection
        CustomAreas = New dbiCustomAreaCollection
        Tasks = New dbiTaskItemCollection
        ColumnTypes = New dbiColumnTypeCollection
        SelectedDates = New ObservableCollection(Of DateTime)
        Images = New List(Of ImageSource)
        WeekendDays = New List(Of DayOfWeek)
    End Sub

    Protected Overrides Sub OnPropertyChanged(e As DependencyPropertyChangedEventArgs)
        MyBase.OnPropertyChanged(e)
        If e.Property Is SelectedViewProperty Then
            RaiseEvent ViewTypeChanged(Me, New ViewTypeChangedEventArgs With {.ViewType = CType(e.NewValue, enumViewType)})
        End If
    End Sub

    ''' <summary>
    ''' Prints the control on the printer chosen in WPF's print dialog, with PrintTitle as the job's
    ''' description.
    ''' </summary>
    Public Sub Print()
        Dim dialog As New PrintDialog
        If dialog.ShowDialog() = True Then
            dialog.PrintVisual(Me, PrintTitle)
        End If
    End Sub

    ''' <summary>
    ''' Redraws the control.
    ''' </summary>
    Public Sub Invalidate()
        InvalidateVisual()
    End Sub

    Public Sub ReleaseMouse()
        ReleaseMouseCapture()
    End Sub

    ' These two only touch the real control's drawing.
    Public Sub UnSelectAppointments(redraw As Boolean)
    End Sub

    Public Sub SetScrollToTime(time As DateTime)
    End Sub

End Class
