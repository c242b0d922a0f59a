Imports PDA.DataClass
Imports PDA.UtilityModule
Imports PDA.Validate
Imports PDA.Element
Imports PDA.myCustomControl

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

End Class
