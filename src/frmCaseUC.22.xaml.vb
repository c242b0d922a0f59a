Imports System.Windows
Imports System.Windows.Controls

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

End Class
