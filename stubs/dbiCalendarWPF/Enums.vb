' Stand-in for the calendar control: the enumerations that the seven parts name. Each part has its
' own names for a value, so one value can carry several names.

Public Enum enumViewType
    Day = 0
    DayView = 0
    vwTypeDay = 0
    Days = 0
    Week = 1
    WeekView = 1
    vwTypeWeek = 1
    Month = 2
    MonthView = 2
    vwTypeMonth = 2
    Months = 3
    Years = 4
End Enum

Public Enum enumNavigationButton
    Previous = 0
    [Next] = 1
    NextButton = 1
    nbNext = 1
End Enum

Public Enum enumAppointmentType
    AppointmentsOnly = 0
    Appointments = 0
    Contacts = 1
    astContact = 1
    Locations = 2
    astLocation = 2
    Tasks = 3
    Todo = 4
End Enum

Public Enum enumGroupType
    Contacts
    Locations
    Tasks
    CalendarColumnByLocationAllDatesOneColumn
    CalendarColumnByDateLocationOneColumn
End Enum

Public Enum enumPrintReportType
    All
    Current
End Enum
