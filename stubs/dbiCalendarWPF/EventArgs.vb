' Stand-in for the calendar control: the arguments of its events, with the members that the
' parts' handlers read or set. The real control fills them while it draws and handles the mouse;
' this stand-in raises only ViewTypeChanged, AppointmentTypeChanged and GroupTypeChanged.

Public Class NavigationButtonClickEventArgs
    Inherits EventArgs
    Public Property Button As enumNavigationButton
End Class

Public Class AppButtonClickEventArgs
    Inherits EventArgs
    Public Property Appointment As dbiAppointmentItem
End Class

Public Class AppointmentClickEventArgs
    Inherits EventArgs
    Public Property Appointment As dbiAppointmentItem
    Public Property Button As MouseButton
    Public Property MouseEvent As MouseButtonEventArgs
End Class

Public Class BeforeAppointmentAddEventArgs
    Inherits EventArgs
    Public Property Appointment As dbiAppointmentItem
End Class

Public Class BeforeAppointmentChangeEventArgs
    Inherits EventArgs
    Public Property Appointment As dbiAppointmentItem
    Public Property OriginalAppointment As dbiAppointmentItem
    Public Property AllowChange As Boolean = True
End Class

Public Class AfterAppointmentChangeEventArgs
    Inherits EventArgs
    Public Property Appointment As dbiAppointmentItem
    Public Property OriginalAppointment As dbiAppointmentItem
End Class

Public Class AfterAppointmentUnselectEventArgs
    Inherits EventArgs
    Public Property Appointment As dbiAppointmentItem
End Class

Public Class BeforeContextMenuAppointmentChangeEventArgs
    Inherits EventArgs
    Public Property Appointment As dbiAppointmentItem
    Public Property AllDayEvent As Boolean
    Public Property Contact As dbiContactItem
    Public Property Location As dbiLocationItem
    Public Property Task As dbiTaskItem
    Public Property AllowChange As Boolean = True
End Class

Public Class AfterContextMenuAppointmentChangeEventArgs
    Inherits EventArgs
    Public Property Appointment As dbiAppointmentItem
End Class

Public Class BeforeTimeSelectEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' Minutes after midnight.
    ''' </summary>
    Public Property Start As Integer
    Public Property [End] As Integer
    Public Property AllowSelect As Boolean = True
End Class

Public Class AfterTimeBlockSelectEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' Minutes after midnight.
    ''' </summary>
    Public Property Start As Integer
    Public Property [End] As Integer
    ''' <summary>
    ''' 1-based day view column.
    ''' </summary>
    Public Property Column As Integer
End Class

Public Class ViewTypeChangedEventArgs
    Inherits EventArgs
    Public Property ViewType As enumViewType
End Class

Public Class AppointmentTypeChangedEventArgs
    Inherits EventArgs
    Public Property AppointmentType As enumAppointmentType
End Class

Public Class GroupTypeChangedEventArgs
    Inherits EventArgs
    Public Property GroupType As enumGroupType
End Class

Public Class WeekSummaryClickEventArgs
    Inherits EventArgs
    Public Property DateStart As DateTime
    Public Property DateEnd As DateTime
End Class

Public Class BeforePaintTitleEventArgs
    Inherits EventArgs
    Public Property Text As String
    Public Property Location As dbiLocationItem
End Class

Public Class BeforeUserDrawnNavigationAreaEventArgs
    Inherits EventArgs
    Public Property Text As String
End Class

Public Class BeforeUserDrawnDayHeaderEventArgs
    Inherits EventArgs
    Public Property [Date] As DateTime
    Public Property Text As String
    Public Property Location As dbiLocationItem
    Public Property PaintBackground As Boolean = True
End Class

Public Class BeforeUserDrawnAppointmentEventArgs
    Inherits EventArgs
    Public Property Appointment As dbiAppointmentItem
    Public Property Text As String
    Public Property PaintAppointment As Boolean = True
End Class

Public Class BeforeUserDrawnWeekSummaryEventArgs
    Inherits EventArgs
    Public Property [Date] As DateTime
    Public Property Text As String
End Class

Public Class AfterUserDrawnAppointmentEventArgs
    Inherits EventArgs
    Public Property Appointment As dbiAppointmentItem
    Public Property Selected As Boolean
    Public Property Rect As Rect
    Public Property Canvas As Canvas
End Class

Public Class AfterUserDrawnDayHeaderEventArgs
    Inherits EventArgs
    Public Property Location As dbiLocationItem
    Public Property Rect As Rect
    Public Property Canvas As Canvas
End Class

Public Class AfterUserDrawnDayViewCellEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' Start and End are minutes after midnight.
    ''' </summary>
    Public Property Column As Integer
    Public Property Start As Integer
    Public Property [End] As Integer
    Public Property Rect As Rect
    Public Property Canvas As Canvas
End Class

Public Class AfterUserDrawnDateEventArgs
    Inherits EventArgs
    Public Property Rect As Rect
    Public Property Canvas As Canvas
End Class
