''' <summary>
''' Code-behind for an about window. Loading sets the title text, and the OK button hides the window
''' instead of closing it. Each listed hyperlink's click starts a process on its NavigateUri. A
''' left-button handler calls DragMove so the window can be dragged.
''' </summary>
Public Class frmAboutWindow

    Private Sub cmdAboutOK_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdAboutOK.Click

        Me.Hide()

    End Sub

    Private Sub HyperlinkNavigate(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles hl.Click, hlLANTALIA.Click, hlTALROVAN.Click, hlCYSALIN.Click
        'Separates the URL link for webpage launching

        Dim strInput As String = sender.NavigateUri().ToString()
        System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo(strInput))
    End Sub

    Private Sub frmAboutWindow_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        lblAboutTitle.Text = "Passive Design Assistant (version 1.1)"
    End Sub

    Private Sub Window_MouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        DragMove()
    End Sub

End Class
