Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

End Class
