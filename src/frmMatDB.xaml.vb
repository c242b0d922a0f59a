' Backs a draggable window that binds its data grid to dGridFabrics when it loads, and is hidden
' rather than closed.
Option Strict On
Option Explicit On
Imports System.Collections.ObjectModel

Partial Public Class frmMatDB

    Private matData As New ObservableCollection(Of matLayer)


    Private Sub Window_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' Begin dragging the window
        Me.DragMove()
    End Sub

    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)

        dGridMatDB.ItemsSource = dGridFabrics

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Button1.Click
        ' Hide keeps this window instance alive, so it can be shown again with its grid binding
        ' intact.
        Me.Hide()
    End Sub

End Class
