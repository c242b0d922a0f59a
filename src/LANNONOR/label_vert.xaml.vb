Imports PDA
Namespace LANNONOR
Partial Public Class label_vert
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Named elements such as myTextblock stay Nothing until InitializeComponent runs.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


End Class
End Namespace
