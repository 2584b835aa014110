' Copies the output text to the clipboard and shows "Done" in a label, which a two-second
' dispatcher timer then clears; closing the main window also closes the glyph window if one
' exists.
Imports System.IO.Ports
Imports System.ComponentModel
Imports System.Windows.Threading
Imports System.Windows
Imports System.Windows.Controls
Partial Public Class MainWindow
    Inherits Window

    Private Sub Button_Clipboard_Click(sender As Object, e As RoutedEventArgs) Handles Button_Clipboard.Click 'Clipboard
        ' SetText throws if another process holds the clipboard open; the error is shown and the
        ' label and timer steps are skipped.
        Try
            Clipboard.SetText(TB_Output.Text)
        Catch ex As Exception
            MessageBox.Show("Error copying to clipboard: " & ex.Message, "Clipboard Error", MessageBoxButton.OK, MessageBoxImage.Error)
            Exit Sub
        End Try
        LB_Clipboard.Content = "Done"
        ' Each click starts a separate timer, so after repeated clicks the earliest one to tick
        ' clears the label.
        Dim timer As New DispatcherTimer
        timer.Interval = TimeSpan.FromSeconds(2)
        AddHandler timer.Tick, AddressOf Timer_Tick
        timer.Start()
    End Sub

    Private Sub Timer_Tick(sender As Object, e As EventArgs)
        LB_Clipboard.Content = ""
        ' Stopping the sender makes each timer tick only once.
        CType(sender, DispatcherTimer).Stop()
    End Sub

    Private Sub Window_Closing(sender As Object, e As CancelEventArgs)
        ' The null check covers the case where no glyph window was ever assigned.
        If GlyphWindow IsNot Nothing Then GlyphWindow.Close()
    End Sub
End Class
