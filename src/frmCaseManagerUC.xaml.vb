' Manages a list of cases that are opened, created, deleted and compared by swapping user controls
' into two canvases on the main window. Each handler that opens a view first clears the
' CaseFormShow flag on every case and empties both canvases, so only one view is shown at a time.
' RefreshList then rebuilds the list so that row i always shows case i, with a star on the open
' case. The other handlers depend on that row-to-index match. The mouse handlers put hints into
' the main window's status bar.
Imports System.Windows
Imports System.Windows.Controls


Partial Public Class frmCaseManagerUC
    Inherits UserControl

    ''' <summary>
    ''' Opening a case always builds a new frmCaseUC rather than reusing an earlier one. The view is
    ''' sized to the main window before RefreshList runs, and that refresh adds the star to the
    ''' newly opened case.
    ''' </summary>
    Private Sub cmdOpenCase_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdOpenCase.Click
        If lstCases.SelectedIndex < 0 Then Return
        Dim i As Integer
        For i = 0 To NumOfCases - 1
            Cases(i).CaseFormShow = False
        Next i
        myfrmMDI.Canvas4.Children.Clear()
        myfrmMDI.Canvas3.Children.Clear()
        frmCases(lstCases.SelectedIndex) = New frmCaseUC
        frmCases(lstCases.SelectedIndex).Caseid = lstCases.SelectedIndex
        Cases(lstCases.SelectedIndex).CaseFormShow = True
        myfrmMDI.Canvas3.Children.Add(frmCases(lstCases.SelectedIndex))

        myfrmMDI.MainWindowChangeSize(frmCases(lstCases.SelectedIndex), myfrmMDI.ActualWidth, myfrmMDI.ActualHeight)

        RefreshList()
    End Sub

    ''' <summary>
    ''' A single selection is confirmed and removed directly. Any other count, including zero, takes
    ''' the multi-select branch. With zero, both arrays are empty and only the list is refreshed.
    ''' </summary>
    Private Sub cmdDeleteCase_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdDeleteCase.Click
        Dim result
        Dim i As Integer
        Dim i2 As Integer
        Dim indexes()
        Dim caseNames()

        If lstCases.SelectedItems.Count = 1 Then
            If lstCases.SelectedIndex >= 0 Then
                result = MsgBox("Delete Case '" & Cases(lstCases.SelectedIndex).CaseName & "'? You cannot undo this action.", vbYesNo, "Delete Case")
                If result = vbYes Then
                    RemoveCase(lstCases.SelectedIndex)
                End If
                RefreshList()
            End If 'otherwise don't do anything because nothing is selected
        Else
            'indexes stores all selected indexes
            ReDim caseNames(lstCases.SelectedItems.Count - 1)
            Dim i4 As Integer
            ReDim indexes(lstCases.SelectedItems.Count - 1)
            For i = 0 To (lstCases.SelectedItems.Count - 1)
                ' Each row is its own ListBoxItem, so its list position is found by reference even
                ' when it is scrolled out of view or shows the same text as another. That position
                ' equals its index in Cases because RefreshList inserts row i for case i.
                i4 = lstCases.Items.IndexOf(lstCases.SelectedItems(i))
                indexes(i) = i4
                caseNames(i) = Cases(i4).CaseName
            Next i
            ' Sorts the indexes ascending and moves caseNames with them, so each name stays paired
            ' with its index. For example, selected rows 5, 2 and 7 become 2, 5, 7, and the user
            ' is asked about 7, then 5, then 2.
            Array.Sort(indexes, caseNames)
            For i = 0 To indexes.Count - 1
                ' Walking from the highest index down keeps each lower recorded index valid, even
                ' if removing a case shifts the cases after it. Answering No skips only that case;
                ' the user is still asked about the rest.
                i2 = indexes.Count - 1 - i
                result = MsgBox("Delete Case '" & caseNames(i2) & "'? You cannot undo this action.", vbYesNo, "Delete Case")
                If result = vbYes Then
                    RemoveCase(indexes(i2))
                End If
            Next
            RefreshList()
        End If
    End Sub

    ''' <summary>
    ''' This closes any open case view and shows a blank new-case form in Canvas4. Form_Reset runs
    ''' after the form has been added to the canvas.
    ''' </summary>
    Private Sub cmdNewCase_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdNewCase.Click
        Dim i As Integer
        Dim frmNewCase As New frmNewCaseUC
        myfrmMDI.Canvas3.Children.Clear()
        For i = 0 To NumOfCases - 1
            Cases(i).CaseFormShow = False
        Next i
        myfrmMDI.Canvas4.Children.Clear()
        frmNewCase = New frmNewCaseUC
        frmNewCase.Focus()
        myfrmMDI.Canvas4.Children.Add(frmNewCase)

        RefreshList()
        frmNewCase.Form_Reset()
    End Sub

    ''' <summary>
    ''' The list is rebuilt from Cases, so any multi-selection collapses to the single saved
    ''' SelectedIndex.
    ''' </summary>
    Sub RefreshList()
        Dim i As Integer
        Dim savedindex As Integer = lstCases.SelectedIndex
        lstCases.Items.Clear()
        For i = 0 To (NumOfCases - 1)
            If Cases(i).CaseFormShow Then
                lstCases.Items.Insert(i, New ListBoxItem With {.Content = "* " & Cases(i).CaseName & "  (" & Cases(i).CaseDate & ")"})
            Else
                lstCases.Items.Insert(i, New ListBoxItem With {.Content = Cases(i).CaseName & "  (" & Cases(i).CaseDate & ")"})
            End If
        Next i
        lstCases.SelectedIndex = savedindex

        ' If the saved row no longer exists, the row above it is selected. For example, deleting
        ' the last of five cases leaves index 4 unselectable, so index 3 is chosen. A saved index
        ' of 0 that fails stays unselected.
        If lstCases.SelectedIndex = -1 And savedindex > 0 Then
            lstCases.SelectedIndex = savedindex - 1
        End If
    End Sub

    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        RefreshList()
    End Sub

    ''' <summary>
    ''' A comparison holds at most four cases, because cmdCompare_Click fills exactly four slots.
    ''' More than four selected disables Compare and shows a wrapped "Too many" label in a smaller
    ''' font. With zero or one selected, Open stays enabled and Compare is disabled.
    ''' </summary>
    Private Sub lstCases_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles lstCases.SelectionChanged
        If lstCases.SelectedItems.Count > 1 Then
            cmdOpenCase.IsEnabled = False
            cmdDeleteCase.IsEnabled = True
            If lstCases.SelectedItems.Count > 4 Then
                cmdCompare.IsEnabled = False
                Dim text As New TextBlock
                text.Text = "Too many"
                text.TextWrapping = TextWrapping.Wrap
                cmdCompare.Content = text
                cmdCompare.FontSize = 10
            Else
                cmdCompare.IsEnabled = True
                cmdCompare.Content = "Compare"
                cmdCompare.FontSize = 12

            End If
        Else
            cmdOpenCase.IsEnabled = True
            cmdDeleteCase.IsEnabled = True
            cmdCompare.IsEnabled = False
            cmdCompare.Content = "Compare"
            cmdCompare.FontSize = 12
        End If
    End Sub

    ''' <summary>
    ''' This calls the Open handler directly, so a double-click behaves exactly like pressing Open,
    ''' but only for a single selection.
    ''' </summary>
    Private Sub lstCases_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        If lstCases.SelectedItems.Count = 1 Then
            cmdOpenCase_Click(sender, New RoutedEventArgs)
        End If
    End Sub

    Private Sub cmdCompare_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdCompare.Click
        Dim i As Integer
        For i = 0 To NumOfCases - 1
            Cases(i).CaseFormShow = False
        Next

        myfrmMDI.Canvas4.Children.Clear()
        myfrmMDI.Canvas3.Children.Clear()

        ' The indexes are kept in SelectedItems order and are not sorted.
        Dim selectedIndexes(lstCases.SelectedItems.Count - 1) As Integer
        For i = 0 To lstCases.SelectedItems.Count - 1
            ' Same row-to-index mapping as in delete, so each entry is an index into Cases.
            selectedIndexes(i) = lstCases.Items.IndexOf(lstCases.SelectedItems(i))
        Next i


        myfrmCompare = New compareResultsUC()

        myfrmMDI.Canvas3.Children.Add(myfrmCompare)
        myfrmMDI.MainWindowChangeSize(myfrmCompare, myfrmMDI.ActualWidth, myfrmMDI.ActualHeight)

        ' Unused slots are padded with -1. For example, selecting rows 3 and 1 gives slots 3, 1,
        ' -1, -1.
        For i = 0 To 3
            If i < selectedIndexes.Count Then
                myfrmCompare.myCasesToCompare(i) = selectedIndexes(i)
            Else
                myfrmCompare.myCasesToCompare(i) = -1
            End If
        Next
        ' Clearing the flags again before the refresh means no case is starred while the
        ' comparison is shown.
        For i = 0 To NumOfCases - 1
            Cases(i).CaseFormShow = False
        Next

        RefreshList()

    End Sub


    Private Sub UpdateStatusBar_CaseManager(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles cmdNewCase.MouseEnter, lstCases.MouseEnter, cmdDeleteCase.MouseEnter, cmdCompare.MouseEnter, cmdOpenCase.MouseEnter
        ' The main window is found by comparing type names across the open windows. If none
        ' matches, the status bar is left unchanged.
        Dim window As Object = (From w In Application.Current.Windows() Where w.GetType.Name = GetType(Window1).Name).FirstOrDefault
        If window Is Nothing = False Then
            DirectCast(window, Window1).PDAStatusBarImage.Opacity = 1
            Select Case sender.Name
                Case "cmdNewCase"
                    DirectCast(window, Window1).PDAStatusBar.Text = "Click New to begin entering a new case."
                Case "cmdOpenCase"
                    DirectCast(window, Window1).PDAStatusBar.Text = "Click Open to view/edit the selected case."
                Case "cmdDeleteCase"
                    DirectCast(window, Window1).PDAStatusBar.Text = "Click Delete to delete the selected case."
                Case "cmdCompare"
                    DirectCast(window, Window1).PDAStatusBar.Text = "Click Compare to compare results of the selected cases."
                Case "lstCases"
                    DirectCast(window, Window1).PDAStatusBar.Text = "Select a case to Open or Delete (or Double click to Open). Select multiple cases to compare by holding the Shift or Ctrl key."
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Leaving the whole control shows the short F1 hint. Leaving one of its child controls shows
    ''' the New hint plus the F1 hint, and the icon is dimmed in both cases.
    ''' </summary>
    Private Sub RestoreStatusBar_CaseManager(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles UCCaseManager.MouseLeave, lstCases.MouseLeave, cmdOpenCase.MouseLeave, cmdDeleteCase.MouseLeave, cmdNewCase.MouseLeave, cmdCompare.MouseLeave
        Dim window As Object = (From w In Application.Current.Windows() Where w.GetType.Name = GetType(Window1).Name).FirstOrDefault
        If window Is Nothing = False Then
            DirectCast(window, Window1).PDAStatusBarImage.Opacity = 0.2
            If sender.Name = "UCCaseManager" Then
                DirectCast(window, Window1).PDAStatusBar.Text = "Press F1 for help."
            Else
                DirectCast(window, Window1).PDAStatusBar.Text = "Click New to begin entering a new case. Press F1 for help."
            End If
        End If
    End Sub

End Class
