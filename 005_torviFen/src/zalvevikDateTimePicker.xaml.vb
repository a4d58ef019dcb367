Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' A composite control that merges the date from DatePickerDate and a minute-of-day from
''' ComboBoxTime into one DateTimeValue. _SelectedDate and _SelectedTime hold the two parts, and
''' every path in either direction works through them.
''' </summary>
Public Class zalvevikDateTimePicker
    Inherits UserControl
    Implements INotifyPropertyChanged

    Private _DateTimeValue As Date
    Private _DayTimeStartMinutes As Integer
    Private _DayTimeEndMinutes As Integer
    ''' <summary>
    ''' Minutes after midnight of the current time choice. Only whole minutes are kept; for example,
    ''' 14:30:45 is stored as 870.
    ''' </summary>
    Private _SelectedTime As Integer = 0
    Private _SelectedDate As Date
    Private _TimeIncrement As Integer
    Private _DateMinimum As Date
    Private _DateMaximum As Date

    ''' <summary>
    ''' Starts True so that selection events fired while the control is built, before Loaded,
    ''' neither write DateTimeValue nor raise DateTimeValueChanged.
    ''' </summary>
    Private _InDesignMode As Boolean = True

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Public Event DateTimeValueChanged(sender As Object, e As EventArgs)

    Public Shared DateTimeValueProperty As Object
    Public Shared DayTimeStartMinutesProperty As Object
    Public Shared DayTimeEndMinutesProperty As Object
    Public Shared TimeIncrementProperty As Object
    Public Shared DateMinimumProperty As Object
    Public Shared DateMaximumProperty As Object

    Shared Sub New()
        ' Defaults to today at midnight. Every property shares one callback, which dispatches on
        ' e.Property.
        DateTimeValueProperty = DependencyProperty.Register("DateTimeValue", GetType(DateTime), _
            GetType(zalvevikDateTimePicker), New PropertyMetadata(Date.Now.Date, New PropertyChangedCallback(AddressOf ControlPropertyChanged)))
        DayTimeStartMinutesProperty = DependencyProperty.Register("DayTimeStartMinutes", GetType(Integer), _
            GetType(zalvevikDateTimePicker), New PropertyMetadata(0, New PropertyChangedCallback(AddressOf ControlPropertyChanged)))
        DayTimeEndMinutesProperty = DependencyProperty.Register("DayTimeEndMinutes", GetType(Integer), _
            GetType(zalvevikDateTimePicker), New PropertyMetadata(1440, New PropertyChangedCallback(AddressOf ControlPropertyChanged)))
        TimeIncrementProperty = DependencyProperty.Register("TimeIncrement", GetType(Integer), _
            GetType(zalvevikDateTimePicker), New PropertyMetadata(60, New PropertyChangedCallback(AddressOf ControlPropertyChanged)))
        DateMinimumProperty = DependencyProperty.Register("DateMinimum", GetType(DateTime), _
            GetType(zalvevikDateTimePicker), New PropertyMetadata(New Date(1900, 1, 1), New PropertyChangedCallback(AddressOf ControlPropertyChanged)))
        DateMaximumProperty = DependencyProperty.Register("DateMaximum", GetType(DateTime), _
            GetType(zalvevikDateTimePicker), New PropertyMetadata(Date.MaxValue.Date, New PropertyChangedCallback(AddressOf ControlPropertyChanged)))
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property DateTimeValue As Date
        Get
            Return GetValue(DateTimeValueProperty)
        End Get
        Set(value As Date)
            SetValue(DateTimeValueProperty, value)
        End Set
    End Property

    Public Property DayTimeStartMinutes As Integer
        Get
            Return GetValue(DayTimeStartMinutesProperty)
        End Get
        Set(value As Integer)
            SetValue(DayTimeStartMinutesProperty, value)
        End Set
    End Property

    Public Property DayTimeEndMinutes As Integer
        Get
            Return GetValue(DayTimeEndMinutesProperty)
        End Get
        Set(value As Integer)
            SetValue(DayTimeEndMinutesProperty, value)
        End Set
    End Property

    Public Property TimeIncrement As Integer
        Get
            Return GetValue(TimeIncrementProperty)
        End Get
        Set(value As Integer)
            SetValue(TimeIncrementProperty, value)
        End Set
    End Property

    Public Property DateMinimum As Date
        Get
            Return GetValue(DateMinimumProperty)
        End Get
        Set(value As Date)
            SetValue(DateMinimumProperty, value)
        End Set
    End Property

    Public Property DateMaximum As Date
        Get
            Return GetValue(DateMaximumProperty)
        End Get
        Set(value As Date)
            SetValue(DateMaximumProperty, value)
        End Set
    End Property

    Protected Sub NotifyPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Private Sub setInternalControls()

        ' Refreshes the inner controls only when the bound value differs, at minute precision, from
        ' the moment the held parts give (the date plus the minute offset). When setDateTimeValue
        ' has just written the value, the two already match, even for an entry past one day, so
        ' nothing is rebuilt and no second event is raised.
        If _SelectedDate.Date.AddMinutes(_SelectedTime) <> _
            DateTimeValue.Date.AddMinutes(DateTimeValue.TimeOfDay.Hours * 60 + DateTimeValue.TimeOfDay.Minutes) Then
            Me._SelectedDate = DateTimeValue.Date
            Me._SelectedTime = DateTimeValue.TimeOfDay.Hours * 60 + DateTimeValue.TimeOfDay.Minutes

            DatePickerDate.SelectedDate = _SelectedDate
            ' The time list is rebuilt rather than just reselected, because buildTimePicker is
            ' what picks the entry that matches _SelectedTime.
            buildTimePicker()

            ' Covers changes made from outside, such as a binding or code. Changes made in the UI
            ' raise the event in setDateTimeValue instead.
            If Not Me._InDesignMode Then RaiseEvent DateTimeValueChanged(Me, New EventArgs)
        End If

    End Sub

    Private Shared Sub ControlPropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' The callback is shared, so d is always an zalvevikDateTimePicker, and the cast relies on
        ' that.
        Dim ctrl As zalvevikDateTimePicker = d
        If e.Property Is DateTimeValueProperty Then
            ctrl.NotifyPropertyChanged("DateTimeValue")
            ctrl.setInternalControls()
        End If
        If e.Property Is DayTimeStartMinutesProperty Then
            ctrl.NotifyPropertyChanged("DayTimeStartMinutes")
            ' Start, end and step changes all rebuild the list. The current selection is kept if
            ' its minute is still on the new grid.
            ctrl.buildTimePicker()
        End If
        If e.Property Is DayTimeEndMinutesProperty Then
            ctrl.NotifyPropertyChanged("DayTimeEndMinutes")
            ctrl.buildTimePicker()
        End If
        If e.Property Is TimeIncrementProperty Then
            ctrl.NotifyPropertyChanged("TimeIncrement")
            ctrl.buildTimePicker()
        End If
        If e.Property Is DateMinimumProperty Then
            ctrl.NotifyPropertyChanged("DateMinimum")
            ' The limits only bound the calendar. The time list uses DateMinimum just as a base
            ' date for formatting and is not rebuilt here.
            ctrl.DatePickerDate.DisplayDateStart = ctrl.DateMinimum
        End If
        If e.Property Is DateMaximumProperty Then
            ctrl.NotifyPropertyChanged("DateMaximum")
            ctrl.DatePickerDate.DisplayDateEnd = ctrl.DateMaximum
        End If
    End Sub

    Private Sub ucDateTimePicker_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The mode is read from a fresh DependencyObject, not from the control itself. From Loaded
        ' on, UI selections update DateTimeValue and raise events when the control is not in a
        ' designer.
        _InDesignMode = System.ComponentModel.DesignerProperties.GetIsInDesignMode(New DependencyObject)

        _DateTimeValue = DateTimeValue
        Me._SelectedDate = DateTimeValue.Date
        Me._SelectedTime = DateTimeValue.TimeOfDay.Hours * 60 + DateTimeValue.TimeOfDay.Minutes
        _DayTimeStartMinutes = DayTimeStartMinutes
        _DayTimeEndMinutes = DayTimeEndMinutes
        _DateMinimum = DateMinimum
        _DateMaximum = DateMaximum
        _TimeIncrement = TimeIncrement
        ' The list is built before the date is set, so the time entry is already selected when
        ' DatePickerDate reports its change.
        buildTimePicker()
        DatePickerDate.SelectedDate = _SelectedDate
    End Sub

    Private Sub buildTimePicker()
        Dim increment As Integer = TimeIncrement
        ' Both bounds sit on DateMinimum's day only to give a real time for ToShortTimeString.
        ' Only the minute offsets matter; an end past 1440 shows next-day times.
        Dim minimumTimeDate As Date = DateMinimum.Date.AddMinutes(DayTimeStartMinutes)
        Dim maximumTimeDate As Date = DateMinimum.Date.AddMinutes(DayTimeEndMinutes)
        Dim WorkDate As Date = minimumTimeDate
        Dim timeMinutes As Integer = DayTimeStartMinutes
        Dim ItemIndexSelected As Integer = -1
        Dim lastItemIndex As Integer = 0
        Try
            ComboBoxTime.Items.Clear()
            ' Adds an entry every increment minutes, from start to end inclusive. Each entry's Tag
            ' stores its minute offset; for example, start 480 with step 30 gives 480, 510, 540
            ' and so on.
            Do While WorkDate <= maximumTimeDate
                Dim item As New ComboBoxItem
                item.Content = WorkDate.ToShortTimeString
                item.Tag = timeMinutes
                lastItemIndex = ComboBoxTime.Items.Add(item)

                ' If no entry equals _SelectedTime, ItemIndexSelected stays -1 and no entry is
                ' chosen, so an off-grid time such as 10:30 on an hourly list is kept.
                If timeMinutes = _SelectedTime Then
                    ItemIndexSelected = lastItemIndex
                End If

                timeMinutes += increment
                WorkDate = DateMinimum.Date.AddMinutes(timeMinutes)
            Loop
            ' Setting an entry's index fires ComboBoxTime_SelectionChanged. Outside design mode,
            ' that writes DateTimeValue back; -1 chooses no entry and leaves the value as it is.
            ComboBoxTime.SelectedIndex = ItemIndexSelected
        Catch ex As Exception
            Dim innerMessage As String = ""
            If ex.InnerException IsNot Nothing Then innerMessage = ex.InnerException.Message
            ' Errors while building the list are shown in a message box and not rethrown, so the
            ' list may be left partly filled.
            MessageBox.Show("From buildTimePicker ... " + ex.Message + vbNewLine + vbNewLine + innerMessage)
        End Try
    End Sub

    Private Sub DatePickerDate_SelectedDateChanged(sender As Object, e As SelectionChangedEventArgs) Handles DatePickerDate.SelectedDateChanged
        ' A cleared calendar (no value) leaves the last chosen date in place.
        If DatePickerDate.SelectedDate.HasValue Then
            _SelectedDate = DatePickerDate.SelectedDate
            If Not _InDesignMode Then setDateTimeValue()
        End If
    End Sub

    Private Sub ComboBoxTime_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ComboBoxTime.SelectionChanged
        ' Items.Clear in buildTimePicker fires this handler with index -1, and this check skips
        ' that case.
        If ComboBoxTime.SelectedIndex > -1 Then
            Dim item As ComboBoxItem = ComboBoxTime.Items(ComboBoxTime.SelectedIndex)
            ' The Tag holds the minute offset that buildTimePicker stored for the entry.
            _SelectedTime = item.Tag
            If Not _InDesignMode Then setDateTimeValue()
        End If
    End Sub

    Private Sub setDateTimeValue()
        ' This method only gets called from UI change by the User, always sets a new DateTimeValue 
        ' and will raise the DateTimeValueChanged Event to update a binded object
        If Not _InDesignMode Then
            Dim itemDate As New Date(_SelectedDate.Ticks)
            Dim itemTime As Integer = _SelectedTime
            ' The date part at midnight plus the minute offset; for example, 870 gives 14:30 on
            ' the chosen day. The property callback then calls setInternalControls, which finds
            ' both parts already matching and does nothing more.
            DateTimeValue = itemDate.Date.AddMinutes(itemTime)
            ' This is raised even when the assignment left DateTimeValue unchanged, because the
            ' property callback does not run then.
            RaiseEvent DateTimeValueChanged(Me, New EventArgs)
        End If
    End Sub

End Class
