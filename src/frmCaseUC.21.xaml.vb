Imports PDA.ProjectValues
Imports PDA.myCustomControl
Imports System.Windows
Imports PDA.frmCase
Imports System.Runtime.CompilerServices
Imports System.Windows.Controls
Imports PDA.myCustomToolTip

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector


End Class
