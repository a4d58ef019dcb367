Imports System.Windows
Imports System.Windows.Controls
Imports Dbi.WPFControl
Imports Dbi.WPFControl.dbiCalendar

Partial Public Class CalendarPrint
    ' Calendar Print dialog box that sets PrintTitle, PrintTitleAlign and PrintReportType
    ' on the calendar control it is given.

    Private _mydbiCalendarWPF As dbiCalendarWPF
    ''' <summary>
    ''' Binds the dialog to the given calendar and preselects the radio buttons from its current
    ''' PrintTitleAlign and PrintReportType; the Title and Subtitle text boxes edit the calendar
    ''' directly through their TwoWay bindings on this DataContext.
    ''' </summary>
    Public Sub New(ByVal dbiCalendarWPF2Print As dbiCalendarWPF)
        MyBase.New()
        InitializeComponent()


        ' Set DataContext to this
        Me.DataContext = dbiCalendarWPF2Print
        ' Must be stored before the radio buttons are checked below, since each IsChecked change
        ' raises Checked and those handlers write through this field.
        _mydbiCalendarWPF = dbiCalendarWPF2Print
        ' Set radio buttons

        Select Case _mydbiCalendarWPF.PrintTitleAlign
            Case System.Windows.TextAlignment.Left
                RadioButtonLeft.IsChecked = True
            Case System.Windows.TextAlignment.Right
                RadioButtonRight.IsChecked = True
            Case System.Windows.TextAlignment.Center
                RadioButtonCenter.IsChecked = True
            Case System.Windows.TextAlignment.Justify
                RadioButtonJustify.IsChecked = True
        End Select
        ' Any report type other than All selects Current.
        If _mydbiCalendarWPF.PrintReportType = dbiCalendar.enumPrintReportType.All Then
            RadioButtonAll.IsChecked = True
        Else
            RadioButtonCurrent.IsChecked = True
        End If

    End Sub
    ''' <summary>
    ''' Loaded fires after the constructor, so these checks replace the selection made there and,
    ''' through the Checked handlers, set the calendar to Center and Current each time the dialog
    ''' opens.
    ''' </summary>
    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' For now, we'd only handle centered PrintTitles
        ' and the current calendar report
        RadioButtonCenter.IsChecked = True
        RadioButtonCurrent.IsChecked = True

    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles OKButton.Click

        ' Setting DialogResult closes a window opened with ShowDialog, which then returns this
        ' value.
        Me.DialogResult = True
    End Sub


    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles CancelButton.Click

        ' Values already written by the bindings and Checked handlers stay on the calendar.
        Me.DialogResult = False
    End Sub

    Private Sub RadioButtonAlignment_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles RadioButtonJustify.Checked, RadioButtonCenter.Checked, RadioButtonRight.Checked, RadioButtonLeft.Checked

        Dim myRadioButton As RadioButton = DirectCast(sender, RadioButton)
        ' Matches the button's Content text, so the labels in the XAML must stay exactly Left,
        ' Center, Right and Justify.
        Select Case myRadioButton.Content
            Case "Left"
                _mydbiCalendarWPF.PrintTitleAlign = TextAlignment.Left
            Case "Center"
                _mydbiCalendarWPF.PrintTitleAlign = TextAlignment.Center
            Case "Right"
                _mydbiCalendarWPF.PrintTitleAlign = TextAlignment.Right
            Case "Justify"
                _mydbiCalendarWPF.PrintTitleAlign = TextAlignment.Justify
        End Select
    End Sub

    Private Sub RadioButtonReportType_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles RadioButtonCurrent.Checked, RadioButtonAll.Checked
        Dim myRadioButton As RadioButton = DirectCast(sender, RadioButton)
        ' As above, Content must read All or Current; only the newly checked button in the group
        ' acts.
        Select Case myRadioButton.Content
            Case "All"
                _mydbiCalendarWPF.PrintReportType = dbiCalendar.enumPrintReportType.All
            Case "Current"
                _mydbiCalendarWPF.PrintReportType = dbiCalendar.enumPrintReportType.Current
        End Select

    End Sub

End Class
