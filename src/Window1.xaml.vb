Partial Public Class Window1
    Inherits Window

    ''' <summary>
    ''' Each case form that frmNewCaseUC creates is added here.
    ''' </summary>
    Public myCaseWindowChildren As New List(Of frmCaseUC)

    ''' <summary>
    ''' The two panels are placed once the window is on screen, when modGlobals has created them.
    ''' </summary>
    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        grpProject.Content = myfrmProject
        grpCases.Content = myfrmCaseManager
    End Sub

    ''' <summary>
    ''' w and h are the window's size. The form gets what is left of it beside the panels, the
    ''' menu and the status bar, which is the size of Canvas3.
    ''' </summary>
    Public Sub MainWindowChangeSize(ByVal ctl As FrameworkElement, ByVal w As Single, ByVal h As Single)
        ctl.Width = Math.Max(0, w - (ActualWidth - Canvas3.ActualWidth))
        ctl.Height = Math.Max(0, h - (ActualHeight - Canvas3.ActualHeight))
    End Sub

    Private Sub Canvas3_SizeChanged(ByVal sender As Object, ByVal e As System.Windows.SizeChangedEventArgs)
        For Each ctl As FrameworkElement In Canvas3.Children
            MainWindowChangeSize(ctl, ActualWidth, ActualHeight)
        Next
    End Sub

    Private Sub mnuNewProject_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' The new-case panel lists the old cases, so it goes too.
        Canvas4.Children.Clear()
        ResetData()
        myfrmProject.FillValues()
        myfrmCaseManager.RefreshList()
    End Sub

    Private Sub mnuOpenProject_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim dlg As New Microsoft.Win32.OpenFileDialog
        Dim ok As Boolean
        dlg.Filter = "PDA project (*.xml)|*.xml|All files (*.*)|*.*"
        If Not dlg.ShowDialog(Me).GetValueOrDefault Then Exit Sub

        Canvas4.Children.Clear()
        Try
            ok = OpenProjectXML(dlg.FileName)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Open Project")
            Exit Sub
        End Try
        ' OpenProjectXML resets SaveFileName, so it is set afterwards.
        If ok Then
            SaveFileName = dlg.FileName
        Else
            MsgBox("Not every case of the project could be read.", MsgBoxStyle.Critical, "Open Project")
        End If
        myfrmProject.FillValues()
        myfrmCaseManager.RefreshList()
    End Sub

    Private Sub mnuSaveProject_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Dim dlg As New Microsoft.Win32.SaveFileDialog
        dlg.Filter = "PDA project (*.xml)|*.xml|All files (*.*)|*.*"
        dlg.DefaultExt = ".xml"
        dlg.FileName = SaveFileName
        If Not dlg.ShowDialog(Me).GetValueOrDefault Then Exit Sub

        Try
            SaveProjectXML(dlg.FileName)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Save Project")
            Exit Sub
        End Try
        SaveFileName = dlg.FileName
    End Sub

    ''' <summary>
    ''' The conversions change every stored value, so they run only when the system changes.
    ''' </summary>
    Private Sub mnuUnitsSI_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        If MyProject.UnitSystem = "SI" Then Exit Sub
        MyProject.UnitSystem = "SI"
        UnitsToSI()
    End Sub

    Private Sub mnuUnitsIP_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        If MyProject.UnitSystem = "IP" Then Exit Sub
        MyProject.UnitSystem = "IP"
        UnitsToIP()
    End Sub

    Private Sub mnuMatDB_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ShowMaterialsDB()
    End Sub

    ''' <summary>
    ''' Shows the materials database owned by this window, from the menu or a case form's button.
    ''' </summary>
    Public Sub ShowMaterialsDB()
        If myfrmMatDB.IsVisible Then
            myfrmMatDB.Activate()
            myfrmMatDB.Owner = Me
        Else
            ' A maximized window reports its restored Top and Left, so centring uses its actual
            ' size from an origin of 0.
            If WindowState = WindowState.Maximized Then
                ' Math.Max stops the database window from opening above or left of the screen edge
                ' when it is larger than the main window.
                myfrmMatDB.Top = Math.Max(0, (ActualHeight / 2) - (myfrmMatDB.Height / 2))
                myfrmMatDB.Left = Math.Max(0, (ActualWidth / 2) - (myfrmMatDB.Width / 2))
            Else
                myfrmMatDB.Top = Math.Max(0, (Top + (Height / 2)) - (myfrmMatDB.Height / 2))
                myfrmMatDB.Left = Math.Max(0, (Left + (Width / 2)) - (myfrmMatDB.Width / 2))
            End If
            myfrmMatDB.Owner = Me
            myfrmMatDB.Show()
        End If
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        myfrmAboutWindow.Owner = Me
        myfrmAboutWindow.Show()
        myfrmAboutWindow.Activate()
    End Sub

    ''' <summary>
    ''' F1 anywhere in the window and the Help menu item both run ApplicationCommands.Help. The
    ''' shell opens the help file beside the program, as it opens the CSV files.
    ''' </summary>
    Private Sub Help_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        System.Diagnostics.Process.Start(AppDomain.CurrentDomain.BaseDirectory & strHelpFile)
    End Sub

End Class
