' Single resistance value; the constructor sets -999 until CopyFrom or an assignment replaces it.
Imports PDA
Namespace LANNONOR
Public Class GlazingCavityData
    Public FixedResistance As Single

    Public Sub CopyFrom(ByRef CpyCavity As GlazingCavityData)
        Me.FixedResistance = CpyCavity.FixedResistance

    End Sub
    Public Sub New()
        Me.FixedResistance = -999
    End Sub
End Class
End Namespace
