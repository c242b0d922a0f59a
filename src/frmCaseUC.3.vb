Option Explicit On

Imports System.Windows.Controls
Imports System.Windows
Partial Public Class frmCaseUC
    Inherits UserControl


    ''' <summary>
    ''' Each scroll viewer's content is moved back to the canvas origin. A viewer with no content is
    ''' skipped because Canvas.SetLeft and SetTop reject Nothing.
    ''' </summary>
    Private Sub TabControl1_SelectionChanged() Handles TabControl1.SelectionChanged


        ''change the scroll viewer to 0,0 only if the casewindow is big enough
        ''otherwise, we'll get weird canvas shift
        If Me.ActualWidth > myCaseTab.ActualWidth Then

            If Not sv1.Content Is Nothing Then
                Canvas.SetLeft(CType(sv1.Content, UIElement), 0)
                Canvas.SetTop(CType(sv1.Content, UIElement), 0)
            End If

            If Not sv2.Content Is Nothing Then
                Canvas.SetLeft(CType(sv2.Content, UIElement), 0)
                Canvas.SetTop(CType(sv2.Content, UIElement), 0)
            End If

            If Not sv3.Content Is Nothing Then
                Canvas.SetLeft(CType(sv3.Content, UIElement), 0)
                Canvas.SetTop(CType(sv3.Content, UIElement), 0)
            End If

            If Not sv4.Content Is Nothing Then
                Canvas.SetLeft(CType(sv4.Content, UIElement), 0)
                Canvas.SetTop(CType(sv4.Content, UIElement), 0)
            End If

            If Not sv5.Content Is Nothing Then
                Canvas.SetLeft(CType(sv5.Content, UIElement), 0)
                Canvas.SetTop(CType(sv5.Content, UIElement), 0)
            End If

            If Not sv6.Content Is Nothing Then
                Canvas.SetLeft(CType(sv6.Content, UIElement), 0)
                Canvas.SetTop(CType(sv6.Content, UIElement), 0)
            End If

            If Not sv7.Content Is Nothing Then
                Canvas.SetLeft(CType(sv7.Content, UIElement), 0)
                Canvas.SetTop(CType(sv7.Content, UIElement), 0)
            End If

            If Not sv8.Content Is Nothing Then
                Canvas.SetLeft(CType(sv8.Content, UIElement), 0)
                Canvas.SetTop(CType(sv8.Content, UIElement), 0)
            End If

            If Not sv9.Content Is Nothing Then
                Canvas.SetLeft(CType(sv9.Content, UIElement), 0)
                Canvas.SetTop(CType(sv9.Content, UIElement), 0)
            End If

            If Not sv10.Content Is Nothing Then
                Canvas.SetLeft(CType(sv10.Content, UIElement), 0)
                Canvas.SetTop(CType(sv10.Content, UIElement), 0)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Error 424 is swallowed silently. Any other error is shown with its number and this handler's
    ''' name, and the rest of the handler is skipped.
    ''' </summary>
    Private Sub cmbMonthExp_SelectionChanged() Handles cmbMonthExp.SelectionChanged
        On Error GoTo errorhandler

        'activate or deactivate month based on case or water based
        If cmbExp.SelectedIndex = expModes("b"c) Then
            ' This must match the combo item text exactly, or months stay disabled.
            If cmbMonthExp.Text = "User select months exposed" Then
                expMonth.IsEnabled = True
            Else
                expMonth.IsEnabled = False

                ' Months are disabled on every other choice. Only the first such change after
                ' creation leaves the user's month data in place.
                If Me.CreateThisCase Then
                    'the first time we access this, the monthExp is the same month as case, so don't change any users data
                    Me.CreateThisCase = False
                Else
                    'we have already toggled the case and now we want to toggle the water again, so we can wipe out the users inputs
                    Me.ResetMonths(True)
                End If

            End If
        End If
        Exit Sub
errorhandler:
        If Err.Number <> 424 Then 'ignore object required error
            MsgBox(Err.Description & " " & Err.Number & " Month Exposed Selection Changed")
        End If
    End Sub

    ''' <summary>
    ''' Only activeBlind values 0, 1 and 2 select a source option and rerun the volume update. Any
    ''' other value leaves both unchanged.
    ''' </summary>
    Private Sub cmbBlindExp_SelectionChanged() Handles cmbBlindExp.SelectionChanged
        'function handles changing the blind source volume when the user changes the destination volume

        If activeBlind = 0 Then
            optSource_enOffice.IsChecked = True
            opton_Click_BlindSourceVolume()

        ElseIf activeBlind = 1 Then
            optSource_envAdjusted.IsChecked = True
            opton_Click_BlindSourceVolume()

        ElseIf activeBlind = 2 Then
            optSource_enavg.IsChecked = True
            opton_Click_BlindSourceVolume()
        End If
    End Sub

    ''----------------------------------------------------------------------------
    ''----------------------------------------------------------------------------
    ''event to reset view


    Private Sub btnResetView_Click() Handles btnResetView.Click


        ''change the scroll viewer to 0,0 only if the casewindow is big enough
        ''otherwise, we'll get weird canvas shift
        If Me.ActualWidth > myCaseTab.ActualWidth Then
            ' This is the same reset as on tab change. A panel added to one list must be added to
            ' the other too.
            If Not sv1.Content Is Nothing Then
                Canvas.SetLeft(CType(sv1.Content, UIElement), 0)
                Canvas.SetTop(CType(sv1.Content, UIElement), 0)
            End If

            If Not sv2.Content Is Nothing Then
                Canvas.SetLeft(CType(sv2.Content, UIElement), 0)
                Canvas.SetTop(CType(sv2.Content, UIElement), 0)
            End If

            If Not sv3.Content Is Nothing Then
                Canvas.SetLeft(CType(sv3.Content, UIElement), 0)
                Canvas.SetTop(CType(sv3.Content, UIElement), 0)
            End If

            If Not sv4.Content Is Nothing Then
                Canvas.SetLeft(CType(sv4.Content, UIElement), 0)
                Canvas.SetTop(CType(sv4.Content, UIElement), 0)
            End If

            If Not sv5.Content Is Nothing Then
                Canvas.SetLeft(CType(sv5.Content, UIElement), 0)
                Canvas.SetTop(CType(sv5.Content, UIElement), 0)
            End If

            If Not sv6.Content Is Nothing Then
                Canvas.SetLeft(CType(sv6.Content, UIElement), 0)
                Canvas.SetTop(CType(sv6.Content, UIElement), 0)
            End If

            If Not sv7.Content Is Nothing Then
                Canvas.SetLeft(CType(sv7.Content, UIElement), 0)
                Canvas.SetTop(CType(sv7.Content, UIElement), 0)
            End If

            If Not sv8.Content Is Nothing Then
                Canvas.SetLeft(CType(sv8.Content, UIElement), 0)
                Canvas.SetTop(CType(sv8.Content, UIElement), 0)
            End If

            If Not sv9.Content Is Nothing Then
                Canvas.SetLeft(CType(sv9.Content, UIElement), 0)
                Canvas.SetTop(CType(sv9.Content, UIElement), 0)
            End If

            If Not sv10.Content Is Nothing Then
                Canvas.SetLeft(CType(sv10.Content, UIElement), 0)
                Canvas.SetTop(CType(sv10.Content, UIElement), 0)
            End If
        End If

    End Sub


    ''----------------------------------------------------------------------------
    ''----------------------------------------------------------------------------
    ''trigger on generating constructions code and generate constructions form
    Private Sub comboConstruction_TextChanged()
        Dim eachCharOfConst As Char
        Dim constChars As Char()

        ' SelectedIndex is -1 with nothing selected, so this guard keeps Construction(-1) from
        ' being read.
        If comboConstruction.SelectedIndex >= 0 Then
            'Simple construction code generation
            'Extract the construction characters from the text in comboConstruction
            constChars = myCase.Construction(comboConstruction.SelectedIndex).txt.ToCharArray()
            ' One is added per character on top of the counter's current value, which is not reset
            ' here. For example, "ABC" adds 3.
            For Each eachCharOfConst In constChars
                codeConstruction_LayerCount = codeConstruction_LayerCount + 1
            Next
        End If

        ' A new construction form is only built when none exists or Frm reports it not loaded.
        ' Otherwise the current one is left as it is.
        If frmConstruction Is Nothing OrElse Not CBool(Frm.IsLoaded(frmConstruction)) Then
            'this is the normal view method normally accessed by the combobox
            frmConstruction = New frmConstructionUC(Me)

            Frm.myCaseWindowChildren.Add(CType(frmConstruction, myWindowChildType))
            frmConstruction.Caseid = Me.Caseid
            Canvas4.Children.Add(frmConstruction)

            sv4.Content = frmConstruction
            Canvas.SetLeft(sv4, 486) 'right of the case notes canvas
            Canvas.SetTop(sv4, 110)

            ' This runs after placement, so the stored position is 486, 110.
            UpdateLastCanvasPosition(TabItem1.Header.ToString, Canvas.GetLeft(sv4), Canvas.GetTop(sv4), 1)

            ' The form is sized twice, first to the case window's current size and then to the
            ' fixed 509 x 268.
            MainWindowChangeSize(frmConstruction, CSng(ActualWidth), CSng(ActualHeight))

            MainWindowChangeSize(frmConstruction, 509.0F, 268.0F) 'max size

        End If
    End Sub

#Region "dgWallMaterialExp"

    ''' <summary>
    ''' This scans indexes 0 to NumOfCases - 1 and stops after the first child whose case name
    ''' matches.
    ''' </summary>
    Private Sub DGWallMaterialExp_CellEditEnding()
        Dim i As Integer

        For i = 0 To Frm.NumOfCases - 1
            If Not Frm.myCaseWindowChildren(i) Is Nothing Then
                ' CaseName is read through late binding, so a stored child without that member
                ' fails at run time.
                If CType(Frm.myCaseWindowChildren.Item(i), Object).CaseName = Me.CaseName Then
                    Frm.myCaseWindowChildren.Remove(i)
                    Exit For
                End If
            End If
        Next
    End Sub

#End Region

End Class
