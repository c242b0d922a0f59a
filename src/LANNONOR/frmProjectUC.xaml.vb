' Project details form that mirrors six project fields in text boxes. FillValues pushes the
' MyProject values into the boxes when the control loads. Each TextChanged handler writes its box
' straight back into one MyProject field. Together these keep MyProject in step with the form,
' with no separate save step.
Imports PDA
Imports System.Windows.Controls

Namespace LANNONOR
Partial Public Class frmProjectUC
    Inherits System.Windows.Controls.UserControl


    ''' <summary>
    ''' MyProject must refer to a project before this runs, or the first read throws. Each Text
    ''' assignment raises that box's TextChanged handler, which writes the shown text back into the
    ''' same MyProject field.
    ''' </summary>
    Public Sub FillValues()


        'when the form loads fill the controls with the values have been entered into the database 
        txtReference.Text = MyProject.ProjectReference
        txtCreatedDate.Text = MyProject.CreatedDate
        txtJobNumber.Text = MyProject.JobNumber
        txtLANNONORProject.Text = MyProject.PDAProject
        txtClient.Text = MyProject.Client
        txtDescription.Text = MyProject.Description
    End Sub

    ''' <summary>
    ''' Runs on every edit, including the assignment in FillValues, and copies the whole current
    ''' text into the project.
    ''' </summary>
    Private Sub txtReference_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtReference.TextChanged
        MyProject.ProjectReference = txtReference.Text
    End Sub

    Private Sub txtJobNumber_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtJobNumber.TextChanged
        MyProject.JobNumber = txtJobNumber.Text
    End Sub

    Private Sub txtLANNONORProject_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtLANNONORProject.TextChanged
        MyProject.PDAProject = txtLANNONORProject.Text
    End Sub



    Private Sub txtCreatedDate_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtCreatedDate.TextChanged
        MyProject.CreatedDate = txtCreatedDate.Text
    End Sub

    Private Sub txtClient_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtClient.TextChanged
        MyProject.Client = txtClient.Text
    End Sub
    Private Sub txtDescription_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtDescription.TextChanged
        MyProject.Description = txtDescription.Text
    End Sub

    ''' <summary>
    ''' Calling FillValues here fills the boxes from the project once the control is loaded.
    ''' </summary>
    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        'when the form loads fill the controls with the values have been entered into the database 
        FillValues()
    End Sub
End Class
End Namespace
