Imports System.Windows

Partial Public Class Save2XML
    ' Save dialog box that asks whether to save the calendar's appointments to the XML database
    ' of the MainWindow it is given.

    Private _myMainWindow As MainWindow

    Public Sub New(ByVal mainWindow2Save As MainWindow)
        MyBase.New()
        InitializeComponent()

        _myMainWindow = mainWindow2Save
    End Sub

    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles SaveButton.Click

        ' Save2DB reports its own errors and, after a success, sets the setting that makes the
        ' next start load the database.
        _myMainWindow.Save2DB()
        Me.DialogResult = True
    End Sub

End Class
