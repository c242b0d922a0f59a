''' <summary>
''' Pairs a material name with a thickness as a plain mutable holder; the parameterless constructor
''' starts with an empty name and zero thickness, and both properties read and write their fields
''' unchecked.
''' </summary>
Public Class matLayer

    Private _material As String, _thickness As Double

    Public Property Material() As String
        Get
            Return _material

        End Get
        Set(ByVal value As String)
            _material = value

        End Set
    End Property

    Public Property Thickness() As Double
        Get
            Return _thickness

        End Get
        Set(ByVal value As Double)
            _thickness = value

        End Set
    End Property

    Sub New()
        _material = ""
        _thickness = 0.0
    End Sub

    Sub New(ByVal m As String, ByVal t As Double)
        _material = m
        _thickness = t
    End Sub

End Class
