' Collects a name and a starting point for a new case, then creates the case and opens a window
' for it. Window_Loaded fills lstCases from the shared Cases array and enables copying only when
' cases exist. cmdOK_Click rejects empty or duplicate names, and requires a source when copying.
' It then calls AddCase and applies the copy or default settings to the returned index. Last, it
' builds a frmCaseUC for that index, registers it with myfrmMDI, places it on Canvas3 and sizes
' it.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports System.Windows.Media
Imports System.Windows

Partial Public Class frmNewCaseUC

    Public myWindowChildren As New ArrayList

    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

        optBlankCase.IsChecked = True

        ' Names are added in index order, so position i in lstCases is Cases(i); cmdOK_Click
        ' relies on this when copying.
        If NumOfCases > 0 Then
            optSettingsFrom.IsEnabled = True
            lstCases.Items.Clear()
            Dim i As Integer
            For i = 0 To NumOfCases - 1
                lstCases.Items.Add(Cases(i).CaseName)
            Next
        Else
            optSettingsFrom.IsEnabled = False
            lstCases.Items.Clear()
        End If

        ' Only the name is cleared here; the option and list state were already set above.
        Form_Reset_casenameOnly()

    End Sub

    Public Sub Form_Reset()

        ' Rerunning the load logic rebuilds lstCases from the current Cases, so cases added since
        ' the last load appear.
        Window_Loaded(Me, New RoutedEventArgs)

        txtCaseName.Text = ""
        txtCaseName.Focus()

    End Sub

    Public Sub Form_Reset_casenameOnly()

        txtCaseName.Text = ""
        txtCaseName.Focus()

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdCancel.Click

        ' Cancel only clears Canvas4, so no case is created and nothing is added to Cases.
        myfrmMDI.Canvas4.Children.Clear()

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdOK.Click

        Dim newCase As Integer
        Dim j As Integer
        Dim found As Boolean

        If txtCaseName.Text = "" Then
            MsgBox("Please enter a case name", MsgBoxStyle.Critical, "New Case")
            Exit Sub
        End If
        ' StrComp with CompareMethod.Text ignores case, so "Case1" clashes with "case1". Any match
        ' exits the sub, otherwise found stays True and the loop ends after one pass.
        If Not IsNothing(Cases) Then
            found = False
            Do While Not found
                found = True
                For j = 0 To Cases.Length - 1
                    If StrComp(txtCaseName.Text, Cases(j).CaseName, CompareMethod.Text) = 0 Then
                        MsgBox("This case name already exists, please use another", MsgBoxStyle.Critical, "New Case")
                        found = False
                        Exit Sub
                    End If
                Next
            Loop
        End If

        ' This check runs before AddCase, so no case is created when the copy source is missing.
        If optSettingsFrom.IsChecked = True Then
            If lstCases.SelectedIndex < 0 Then
                MsgBox("Please select a case to copy from", MsgBoxStyle.Critical, "New Case")

                Exit Sub
            End If
        End If

        ' The index returned here selects both the case data and its window slot in frmCases.
        newCase = AddCase(txtCaseName.Text)

        myfrmCaseManager.RefreshList()

        If optSettingsFrom.IsChecked = True Then
            ' SelectedIndex maps straight to Cases because lstCases was filled in the same order.
            Cases(newCase).CopyFrom(Cases(lstCases.SelectedIndex))
        End If

        If optDefaultCase.IsChecked = True Then
            Cases(newCase).DefaultCase(newCase)
        End If

        'clears the mdi canvas before adding the new control
        myfrmMDI.Canvas4.Children.Clear()
        Cases(newCase).CreatedBy = txtCreatedBy.Text

        'this shows the window and tells it not to create a new window when opened in future
        Cases(newCase).CaseFormShow = True

        'let's make a new window for this case
        frmCases(newCase) = New frmCaseUC

        'add it to our array of showing child windows
        myfrmMDI.myCaseWindowChildren.Add(frmCases(newCase))

        'add the case's global frm number to the window so that the window can find its case data
        frmCases(newCase).Caseid = newCase

        'put the window on the canvas
        myfrmMDI.Canvas3.Children.Add(frmCases(newCase))

        'set the size of the window
        myfrmMDI.MainWindowChangeSize(frmCases(newCase), CSng(myfrmMDI.ActualWidth), CSng(myfrmMDI.ActualHeight))

        'bring it into focus
        frmCases(newCase).Focus()

        'refresh the window and turn it on
        myfrmCaseManager.RefreshList()
        myfrmMDI.IsEnabled = True

    End Sub

    ''' <summary>
    ''' Both option handlers run the same test, so the list is enabled and white only while
    ''' optSettingsFrom is checked, and gray otherwise.
    ''' </summary>
    Private Sub optSettingsFrom_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles optSettingsFrom.Checked
        If optSettingsFrom.IsChecked = True Then
            lstCases.IsEnabled = True
            lstCases.Background = New SolidColorBrush(Colors.White)
        Else
            lstCases.IsEnabled = False
            lstCases.Background = New SolidColorBrush(Colors.Gray)
        End If
    End Sub


    Private Sub optBlankCase_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles optBlankCase.Checked
        If optSettingsFrom.IsChecked = True Then
            lstCases.IsEnabled = True
            lstCases.Background = New SolidColorBrush(Colors.White)
        Else
            lstCases.IsEnabled = False
            lstCases.Background = New SolidColorBrush(Colors.Gray)
        End If
    End Sub


    Private Sub Window_Closing(ByVal sender As Object, ByVal e As CancelEventArgs)
    End Sub
End Class
