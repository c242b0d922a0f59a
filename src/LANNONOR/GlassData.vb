' Holds one glass type's physical and optical properties as public values. Long-wave, short-wave
' and light values come in paired In and Out Integer members. Description, LW_Ems_Out and
' LW_Ref_Out are properties that only pass through to public backing fields. CopyFrom fills an
' existing instance from another, so callers can duplicate a glass without sharing the object.
Imports PDA
Namespace LANNONOR
Public Class GlassData

    Public Property Description() As String

        Get
            Return m_Description
        End Get
        Set(ByVal Value As String)
            m_Description = Value
        End Set
    End Property
    ''' <summary>
    ''' The backing field is public, so it can be read or set directly without going through
    ''' Description; both routes reach the same value.
    ''' </summary>
    Public m_Description As String
    Public SubType As String
    Public ThermalConductivity As Single
    Public SpecificHeat As Single
    Public Density As Single
    Public VapourResistivity As Single
    Public RefractiveIndex As Single

    Public m_LW_Ems_Out As Integer
    Public Property LW_Ems_Out() As Integer
        Get
            Return Me.m_LW_Ems_Out
        End Get
        Set(ByVal Value As Integer)
            Me.m_LW_Ems_Out = Value

        End Set
    End Property

    Public LW_Ems_In As Integer
    Public m_LW_Ref_Out As Integer
    Public Property LW_Ref_Out() As Integer
        Get
            Return Me.m_LW_Ref_Out
        End Get
        Set(ByVal Value As Integer)
            Me.m_LW_Ref_Out = Value

        End Set
    End Property


    Public LW_Ref_In As Integer
    Public LW_Tra_Out As Integer
    Public LW_Tra_In As Integer
    Public SW_Abs_In As Integer
    Public SW_Abs_Out As Integer
    Public SW_Ref_Out As Integer
    Public SW_Ref_In As Integer
    Public SW_Tra_Out As Integer
    Public SW_Tra_In As Integer
    Public Light_Abs_Out As Integer
    Public Light_Abs_In As Integer
    Public Light_Ref_Out As Integer
    Public Light_Ref_In As Integer
    Public Light_Tra_Out As Integer
    Public Light_Tra_In As Integer

    ''' <summary>
    ''' Copies every member from CpyGlass, the property-backed ones through their properties. A
    ''' Nothing argument fails with NullReferenceException on the first read. Any member added to
    ''' the class must also be added here, or copies keep their old value for it.
    ''' </summary>
    Public Sub CopyFrom(ByVal CpyGlass As GlassData)
        Me.Description = CpyGlass.Description
        Me.SubType = CpyGlass.SubType
        Me.ThermalConductivity = CpyGlass.ThermalConductivity
        Me.SpecificHeat = CpyGlass.SpecificHeat
        Me.Density = CpyGlass.Density
        Me.VapourResistivity = CpyGlass.VapourResistivity
        Me.RefractiveIndex = CpyGlass.RefractiveIndex
        Me.LW_Ems_Out = CpyGlass.LW_Ems_Out
        Me.LW_Ems_In = CpyGlass.LW_Ems_In
        Me.LW_Ref_Out = CpyGlass.LW_Ref_Out
        Me.LW_Ref_In = CpyGlass.LW_Ref_In
        Me.LW_Tra_Out = CpyGlass.LW_Tra_Out
        Me.LW_Tra_In = CpyGlass.LW_Tra_In
        Me.SW_Abs_In = CpyGlass.SW_Abs_In
        Me.SW_Abs_Out = CpyGlass.SW_Abs_Out
        Me.SW_Ref_Out = CpyGlass.SW_Ref_Out
        Me.SW_Ref_In = CpyGlass.SW_Ref_In
        Me.SW_Tra_Out = CpyGlass.SW_Tra_Out
        Me.SW_Tra_In = CpyGlass.SW_Tra_In
        Me.Light_Abs_Out = CpyGlass.Light_Abs_Out
        Me.Light_Abs_In = CpyGlass.Light_Abs_In
        Me.Light_Ref_Out = CpyGlass.Light_Ref_Out
        Me.Light_Ref_In = CpyGlass.Light_Ref_In
        Me.Light_Tra_Out = CpyGlass.Light_Tra_Out
        Me.Light_Tra_In = CpyGlass.Light_Tra_In


    End Sub

End Class
End Namespace
