#Region "Imports"
Imports System
Imports System.Drawing.Color
Imports System.Drawing
Imports System.Globalization.CultureInfo
Imports System.Windows
Imports System.Windows.Media.Animation
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Ink
Imports System.Windows.Threading
Imports System.Windows.Media.Media3D

#End Region

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

End Class
