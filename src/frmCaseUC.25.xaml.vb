Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

#Region "Controls"
#End Region

End Class
