' Stand-in for the calendar control: the items that a calendar holds, and their collections. They
' keep what the parts set on them; the real control draws them, this stand-in does not.

Public Class dbiAppointmentItem
    Public Property Start As DateTime
    Public Property [End] As DateTime
    Public Property Text As String = ""
    Public Property Location As String = ""
    Public Property AllDayEvent As Boolean
    Public Property IsRecurring As Boolean
    Public Property [ReadOnly] As Boolean
    Public Property Locked As Boolean
    Public Property Tag As Object
    ''' <summary>
    ''' Positions in the calendar's Images list; -1 is no image.
    ''' </summary>
    Public Property Image1 As Integer = -1
    Public Property Image2 As Integer = -1
    Public Property Image3 As Integer = -1
    Public ReadOnly Property Contacts As New dbiContactItemCollection
    Public ReadOnly Property Locations As New dbiLocationItemCollection
    Public ReadOnly Property Tasks As New dbiTaskItemCollection

    Public Sub New()
    End Sub

    Public Sub New(start As DateTime, [end] As DateTime)
        Me.Start = start
        Me.End = [end]
    End Sub

    Public Sub New(start As DateTime, [end] As DateTime, text As String)
        Me.New(start, [end])
        Me.Text = text
    End Sub
End Class

Public Class dbiContactItem
    Public Property Title As String = ""
    Public Property FirstName As String = ""
    Public Property LastName As String = ""
    Public Property CompanyName As String = ""
    Public Property Address As String = ""
    Public Property City As String = ""
    Public Property State As String = ""
    Public Property EntryID As String = ""
    Public Property CalendarBackground As Brush
    Public Property TitleForeground As Brush
End Class

Public Class dbiLocationItem
    Public Property Title As String = ""
    Public Property Address As String = ""
    Public Property Address2 As String = ""
    Public Property City As String = ""
    Public Property State As String = ""
    Public Property EntryID As String = ""
    Public Property CalendarBackground As Brush
    Public Property TitleForeground As Brush

    Public Sub New()
    End Sub

    Public Sub New(title As String)
        Me.Title = title
    End Sub
End Class

Public Class dbiTaskItem
    Public Property Subject As String

    Public Sub New(subject As String)
        Me.Subject = subject
    End Sub
End Class

''' <summary>
''' A shaded span of time, on one location or on all of them; a dead zone takes no appointments.
''' </summary>
Public Class dbiCustomArea
    Public Property Start As DateTime
    Public Property [End] As DateTime
    Public Property Background As Brush
    Public Property DeadZone As Boolean
    Public Property Daily As Boolean
    Public Property Location As dbiLocationItem

    Public Sub New()
    End Sub

    Public Sub New(start As DateTime, [end] As DateTime, background As Brush, deadZone As Boolean)
        Me.Start = start
        Me.End = [end]
        Me.Background = background
        Me.DeadZone = deadZone
    End Sub
End Class

''' <summary>
''' One day view column, showing one date.
''' </summary>
Public Class dbiColumnType
    Public Property [Date] As DateTime
End Class

Public Class dbiAppointmentItemCollection
    Inherits ObservableCollection(Of dbiAppointmentItem)
End Class

Public Class dbiContactItemCollection
    Inherits ObservableCollection(Of dbiContactItem)
End Class

Public Class dbiLocationItemCollection
    Inherits ObservableCollection(Of dbiLocationItem)
End Class

Public Class dbiTaskItemCollection
    Inherits ObservableCollection(Of dbiTaskItem)
End Class

Public Class dbiCustomAreaCollection
    Inherits ObservableCollection(Of dbiCustomArea)
End Class

Public Class dbiColumnTypeCollection
    Inherits ObservableCollection(Of dbiColumnType)

    ''' <summary>
    ''' Adds a column for the given date.
    ''' </summary>
    Public Overloads Sub Add(columnDate As DateTime)
        MyBase.Add(New dbiColumnType With {.Date = columnDate})
    End Sub
End Class
