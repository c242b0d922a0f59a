Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup


Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector


End Class
