''' <summary>
''' Describes one material: a text description and source, thermal conductivity, specific heat,
''' density, vapour resistivity, and integer long-wave, short-wave and light absorption, reflection
''' and transmission values for the outer and inner faces. Conductivity, specific heat, density and
''' inside short-wave absorption are stored as numbers but exposed as String properties that convert
''' on each get and set. CopyFromFabric copies every field from another instance.
''' </summary>
Public Class FabricData

    Public m_Description As String
    Public m_Source As String
    Public m_ThermalConductivity As Single
    Public m_SpecificHeat As Single
    Public m_Density As Single
    Public VapourResistivity As Single
    Public LW_Ems_Out, LW_Ems_In As Integer
    Public LW_Ref_Out, LW_Ref_In As Integer
    Public LW_Tra_Out, LW_Tra_In As Integer

    Public m_SW_Abs_In As Integer
    Public SW_Abs_Out As Integer
    Public SW_Ref_Out As Integer, SW_Ref_In As Integer
    Public SW_Tra_Out As Integer, SW_Tra_In As Integer

    Public Light_Abs_Out As Integer, Light_Abs_In As Integer
    Public Light_Ref_Out As Integer, Light_Ref_In As Integer
    Public Light_Tra_Out As Integer, Light_Tra_In As Integer

    Property Description() As String
        Get
            Description = m_Description
        End Get
        Set(ByVal Value As String)
            m_Description = Value
        End Set
    End Property

    ''' <summary>
    ''' CSng and CStr follow the current culture's number format, and setting a non-numeric string
    ''' throws InvalidCastException.
    ''' </summary>
    Property ThermalConductivity() As String
        Get
            ThermalConductivity = CStr(m_ThermalConductivity)
        End Get
        Set(ByVal Value As String)
            m_ThermalConductivity = CSng(Value)
        End Set
    End Property

    Property SpecificHeat() As String
        Get
            SpecificHeat = CStr(m_SpecificHeat)
        End Get
        Set(ByVal Value As String)
            m_SpecificHeat = CSng(Value)
        End Set
    End Property


    Property Density() As String
        Get
            Density = CStr(m_Density)
        End Get
        Set(ByVal Value As String)
            m_Density = CSng(Value)
        End Set
    End Property


    ''' <summary>
    ''' CInt rounds to the nearest integer and sends halves to the even one, so "2.5" is stored as 2
    ''' and "3.5" as 4.
    ''' </summary>
    Property SW_Abs_In() As String
        Get
            SW_Abs_In = CStr(m_SW_Abs_In)
        End Get
        Set(ByVal Value As String)
            m_SW_Abs_In = CInt(Value)
        End Set
    End Property

    Property Source() As String
        Get
            Source = m_Source
        End Get
        Set(ByVal Value As String)
            m_Source = Value
        End Set
    End Property

    Sub CopyFromFabric(ByVal CpyFabric As FabricData)
        Description = CpyFabric.Description
        Source = CpyFabric.Source
        ' These numeric values go through the String properties, so each one is turned into text
        ' and parsed back rather than copied as a number.
        ThermalConductivity = CpyFabric.ThermalConductivity
        SpecificHeat = CpyFabric.SpecificHeat
        Density = CpyFabric.Density
        VapourResistivity = CpyFabric.VapourResistivity
        LW_Ems_Out = CpyFabric.LW_Ems_Out
        LW_Ems_In = CpyFabric.LW_Ems_In
        LW_Ref_Out = CpyFabric.LW_Ref_Out
        LW_Ref_In = CpyFabric.LW_Ref_In
        LW_Tra_Out = CpyFabric.LW_Tra_Out
        LW_Tra_In = CpyFabric.LW_Tra_In
        SW_Abs_In = CpyFabric.SW_Abs_In
        SW_Abs_Out = CpyFabric.SW_Abs_Out
        SW_Ref_Out = CpyFabric.SW_Ref_Out
        SW_Ref_In = CpyFabric.SW_Ref_In
        SW_Tra_Out = CpyFabric.SW_Tra_Out
        SW_Tra_In = CpyFabric.SW_Tra_In
        Light_Abs_Out = CpyFabric.Light_Abs_Out
        Light_Abs_In = CpyFabric.Light_Abs_In
        Light_Ref_Out = CpyFabric.Light_Ref_Out
        Light_Ref_In = CpyFabric.Light_Ref_In
        Light_Tra_Out = CpyFabric.Light_Tra_Out
        Light_Tra_In = CpyFabric.Light_Tra_In
    End Sub
End Class
