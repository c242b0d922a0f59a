Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Interaction logic for wallLabel.xaml
''' </summary>
Public Partial Class wallLabel
    Inherits System.Windows.Controls.UserControl

End Class
