Imports System.Windows
Imports System.Windows.Controls

Namespace dbiCalendarWPFMVVMandXMLData
Partial Public Class MainPage
    Inherits Page

    ''' <summary>
    ''' The view model is found through the grid's DataContext: an x:Name on it would make the
    ''' generated code name its type from inside this namespace, where that name does not resolve.
    ''' </summary>
    Private ReadOnly Property mainPageViewModel As MainPageViewModel
        Get
            Return CType(LayoutRoot.DataContext, MainPageViewModel)
        End Get
    End Property

    ''' <summary>
    ''' Each handler here only forwards the page's event to the MainPageViewModel instance that
    ''' MainPage.xaml declares as the grid's DataContext, which mainPageViewModel returns.
    ''' </summary>
    Private Sub SetCalendarView(ByVal sender As Object, ByVal e As RoutedEventArgs)
        mainPageViewModel.SetCalendarView(sender, e)
    End Sub

    Private Sub LoadFromDB(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Assumes the calendar has already raised Loaded, because the view model creates its XML
        ' database helper in that handler.
        mainPageViewModel.LoadFromDB()
    End Sub

    Private Sub Save2DB(ByVal sender As Object, ByVal e As RoutedEventArgs)
        mainPageViewModel.Save2DB()
    End Sub

    Private Sub dbiCalendarWPF1_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Passes the calendar control through as sender, which the view model keeps and uses for
        ' all later range updates.
        mainPageViewModel.dbiCalendarWPF1_Loaded(sender, e)
    End Sub

    Private Sub AppButtonClick(ByVal sender As Object, ByVal e As Dbi.WPFControl.dbiCalendar.AppButtonClickEventArgs)
        mainPageViewModel.AppButtonClick(sender, e)
    End Sub

    Private Sub NavigationButtonClick(ByVal sender As Object, ByVal e As Dbi.WPFControl.dbiCalendar.NavigationButtonClickEventArgs)
        mainPageViewModel.NavigationButtonClick(sender, e)
    End Sub

    Private Sub dbiCalendarWPF1_BeforeUserDrawnDayHeader(ByVal sender As Object, ByVal e As Dbi.WPFControl.dbiCalendar.BeforeUserDrawnDayHeaderEventArgs)
        mainPageViewModel.dbiCalendarWPF1_BeforeUserDrawnDayHeader(sender, e)
    End Sub

    Private Sub ProductPageLink_RequestNavigate(ByVal sender As Object, ByVal e As System.Windows.Navigation.RequestNavigateEventArgs)
        ' The view model opens the link and marks the event handled.
        mainPageViewModel.ProductPageLink_RequestNavigate(sender, e)
    End Sub

End Class
End Namespace
