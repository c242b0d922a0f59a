' Plain record of a gas's physical properties, held as public fields with no behaviour.
Imports PDA
Namespace LANNONOR
Public Class GasData

    Public Description As String
    Public ThermalConductivity As Single
    Public SpecificHeat As Single
    Public Density As Single
    Public VapourResistivity As Single
    Public Viscosity As Single
End Class
End Namespace
