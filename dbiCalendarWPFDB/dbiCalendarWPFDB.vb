''' <summary>
''' Keeps a calendar's locations, contacts and appointments in an XML "fake" database: one file for
''' each, in the folder named by databaseName, relative to the working folder ("" is the working
''' folder itself). Tasks are not stored: appointments link to the calendar's own Tasks, as they
''' link to its contacts and locations, by position in the calendar's collection.
''' </summary>
Public Class dbiCalendarWPFDB

    Private ReadOnly calendar As dbiCalendarWPF
    Private ReadOnly databaseName As String

    ''' <summary>
    ''' When True, a message box says that the save or the load is complete, after a success only.
    ''' </summary>
    Public Property SaveCompleteMessage As Boolean
    Public Property LoadCompleteMessage As Boolean

    Public Sub New(calendar As dbiCalendarWPF, databaseName As String)
        Me.calendar = calendar
        Me.databaseName = databaseName
    End Sub

    ''' <summary>
    ''' Writes Locations.xml, Contacts.xml and Appointments.xml, making the folder where needed.
    ''' Returns Nothing on success, else the exception.
    ''' </summary>
    Public Function SaveAll2XMLDB() As Exception
        Try
            If databaseName <> "" Then Directory.CreateDirectory(databaseName)

            Dim locationsXml = <Locations>
                                   <%= From l In calendar.Locations Select
                                       <Location>
                                           <Title><%= l.Title %></Title>
                                           <Address><%= l.Address %></Address>
                                           <Address2><%= l.Address2 %></Address2>
                                           <City><%= l.City %></City>
                                           <State><%= l.State %></State>
                                           <EntryID><%= l.EntryID %></EntryID>
                                           <%= colourElement("CalendarBackground", l.CalendarBackground) %>
                                           <%= colourElement("TitleForeground", l.TitleForeground) %>
                                       </Location> %>
                               </Locations>

            Dim contactsXml = <Contacts>
                                  <%= From c In calendar.Contacts Select
                                      <Contact>
                                          <Title><%= c.Title %></Title>
                                          <FirstName><%= c.FirstName %></FirstName>
                                          <LastName><%= c.LastName %></LastName>
                                          <CompanyName><%= c.CompanyName %></CompanyName>
                                          <Address><%= c.Address %></Address>
                                          <City><%= c.City %></City>
                                          <State><%= c.State %></State>
                                          <EntryID><%= c.EntryID %></EntryID>
                                          <%= colourElement("CalendarBackground", c.CalendarBackground) %>
                                          <%= colourElement("TitleForeground", c.TitleForeground) %>
                                      </Contact> %>
                              </Contacts>

            ' Each link is the linked item's position in the calendar's collection.
            Dim appointmentsXml = <Appointments>
                                      <%= From a In calendar.Appointments Select
                                          <Appointment>
                                              <Start><%= a.Start %></Start>
                                              <End><%= a.End %></End>
                                              <Text><%= a.Text %></Text>
                                              <AllDayEvent><%= a.AllDayEvent %></AllDayEvent>
                                              <IsRecurring><%= a.IsRecurring %></IsRecurring>
                                              <%= From i In a.Contacts.Select(Function(c) calendar.Contacts.IndexOf(c)) Where i >= 0 Select <ContactIndex><%= i %></ContactIndex> %>
                                              <%= From i In a.Locations.Select(Function(l) calendar.Locations.IndexOf(l)) Where i >= 0 Select <LocationIndex><%= i %></LocationIndex> %>
                                              <%= From i In a.Tasks.Select(Function(t) calendar.Tasks.IndexOf(t)) Where i >= 0 Select <TaskIndex><%= i %></TaskIndex> %>
                                          </Appointment> %>
                                  </Appointments>

            locationsXml.Save(Path.Combine(databaseName, "Locations.xml"))
            contactsXml.Save(Path.Combine(databaseName, "Contacts.xml"))
            appointmentsXml.Save(Path.Combine(databaseName, "Appointments.xml"))
        Catch ex As Exception
            Return ex
        End Try
        If SaveCompleteMessage Then MessageBox.Show("Save complete.")
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the three files back and refills the calendar's own collections in place, since
    ''' callers may be bound to those very objects. Locations and contacts are read before the
    ''' appointments that link to them. A missing or unreadable file returns its exception and leaves
    ''' the calendar as it was.
    ''' </summary>
    Public Function LoadAllFromXMLDB() As Exception
        Dim locations As List(Of dbiLocationItem)
        Dim contacts As List(Of dbiContactItem)
        Dim appointments As New List(Of dbiAppointmentItem)
        Try
            locations = (From l In XElement.Load(Path.Combine(databaseName, "Locations.xml")).<Location> Select New dbiLocationItem With {
                             .Title = l.<Title>.Value, .Address = l.<Address>.Value, .Address2 = l.<Address2>.Value,
                             .City = l.<City>.Value, .State = l.<State>.Value, .EntryID = l.<EntryID>.Value,
                             .CalendarBackground = readBrush(l.<CalendarBackground>.Value),
                             .TitleForeground = readBrush(l.<TitleForeground>.Value)}).ToList()

            contacts = (From c In XElement.Load(Path.Combine(databaseName, "Contacts.xml")).<Contact> Select New dbiContactItem With {
                            .Title = c.<Title>.Value, .FirstName = c.<FirstName>.Value, .LastName = c.<LastName>.Value,
                            .CompanyName = c.<CompanyName>.Value, .Address = c.<Address>.Value, .City = c.<City>.Value,
                            .State = c.<State>.Value, .EntryID = c.<EntryID>.Value,
                            .CalendarBackground = readBrush(c.<CalendarBackground>.Value),
                            .TitleForeground = readBrush(c.<TitleForeground>.Value)}).ToList()

            For Each a In XElement.Load(Path.Combine(databaseName, "Appointments.xml")).<Appointment>
                Dim appointment As New dbiAppointmentItem(CType(a.<Start>(0), DateTime), CType(a.<End>(0), DateTime), a.<Text>.Value)
                appointment.AllDayEvent = CType(a.<AllDayEvent>(0), Boolean)
                appointment.IsRecurring = CType(a.<IsRecurring>(0), Boolean)
                For Each i In a.<ContactIndex>
                    appointment.Contacts.Add(contacts(CInt(i)))
                Next
                For Each i In a.<LocationIndex>
                    appointment.Locations.Add(locations(CInt(i)))
                Next
                For Each i In a.<TaskIndex>
                    appointment.Tasks.Add(calendar.Tasks(CInt(i)))
                Next
                appointments.Add(appointment)
            Next
        Catch ex As Exception
            Return ex
        End Try

        calendar.Locations.Clear()
        For Each l In locations
            calendar.Locations.Add(l)
        Next
        calendar.Contacts.Clear()
        For Each c In contacts
            calendar.Contacts.Add(c)
        Next
        calendar.Appointments.Clear()
        For Each a In appointments
            calendar.Appointments.Add(a)
        Next
        If LoadCompleteMessage Then MessageBox.Show("Load complete.")
        Return Nothing
    End Function

    ''' <summary>
    ''' A solid colour brush is kept as its colour (#AARRGGBB); other brushes are not kept.
    ''' </summary>
    Private Shared Function colourElement(name As String, brush As Brush) As XElement
        Dim solid = TryCast(brush, SolidColorBrush)
        If solid Is Nothing Then Return Nothing
        Return New XElement(name, solid.Color.ToString())
    End Function

    Private Shared Function readBrush(colour As String) As Brush
        If colour Is Nothing Then Return Nothing
        Return New SolidColorBrush(CType(ColorConverter.ConvertFromString(colour), Color))
    End Function

End Class
