Option Strict On
Option Explicit On

Imports PDA.ProcessEnvironment
Imports PDA.UISupport
Imports PDA.DataManager
Imports PDA.Graph.Processing

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector

    Friend WithEvents cbCaseAutoscale As System.Windows.Controls.CheckBox
    Friend WithEvents txtCaseMinY1 As System.Windows.Controls.TextBox
    Friend WithEvents txtCaseMaxY1 As System.Windows.Controls.TextBox

    Private _contentLoaded As Boolean

    '''<summary>
    '''InitializeComponent
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = True
        Dim resourceLocater As System.Uri = New System.Uri("/PDA;component/frmcaseuc.xaml", System.UriKind.Relative)

        System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Function _CreateDelegate(ByVal delegateType As System.Type, ByVal handler As String) As System.Delegate
        Return System.Delegate.CreateDelegate(delegateType, Me, handler)
    End Function
End Class
