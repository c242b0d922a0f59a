Imports System.Resources
Imports System.Windows.Controls
Imports Microsoft.Win32
Imports System.Windows
Imports System.Math
Imports System.Windows.Media
Imports System.Windows.Media.Effects
Imports System.Data.SqlClient
Imports System.Globalization.CultureInfo
Imports System.Globalization.NumberFormatInfo
Imports System.Windows.Visibility
Imports System.Collections.ObjectModel

Partial Public Class frmCaseUC
    Inherits System.Windows.Controls.UserControl

#Region "COMMON DECLARATIONS"

    'DLL import

    Private Declare Sub GET_GLASS Lib "Resources\Get_glassdll.dll" (ByRef VB_Get_glassUVALUE As Single, ByRef VB_Get_glassG As Single, ByRef VB_Get_glassRsi As Single, ByRef VB_Get_glassRso As Single,  _
            ByRef VB_Get_glassAO As Single, ByRef VB_Get_glassPO As Single, ByRef VB_Get_glassTOO As Single, ByRef VB_Get_glassAI As Single, ByRef VB_Get_glassPI As Single, ByRef _
            VB_Get_glassTI As Single, ByRef VB_Get_glassIERR As Integer)

    '3D plot
    Public angletheta As Single
    Public anglephi As Single
    Public init_camDirnX As Single
    Public init_camDirnY As Single
    Public init_camDirnZ As Single

    Public oldIntSurface As Integer

    ''' <summary>
    ''' Const members are Shared, so these four are the same for every instance and can be read as
    ''' frmCaseUC.sngUDoubleGlazed without a form.
    ''' </summary>
    Public Const sngUDoubleGlazed As Single = 1.54
    Public Const sngUTripleGlazed As Single = 0.8
    Public Const snggDoubleGlazed As Single = 0.6
    Public Const snggTripleGlazed As Single = 0.49

    'Mass data
    Public Const Cycle_in As Single = 1 ' Timestep of calculation in hours
    Public outy As Single, outPHIY As Single     ' Towards Admittance component
    Public outF As Single, outPHIF As Single     ' Diffuse Solar Factor component
    Public outSF As Single, outPHISF As Single   ' Direct Solar Factor component
    ''' <summary>
    ''' A U value is the reciprocal of the total resistance including both surface resistances. For
    ''' example 0.13 + 0.2 + 0.04 = 0.37 m^2 K/W gives about 2.70 W/m^2 K.
    ''' </summary>
    Public outUWAL As Single        ' U value of the module
    ''' <summary>
    ''' Areal heat capacity sums density times specific heat times thickness over the layers
    ''' counted. For example 0.1 m at 2000 kg/m^3 and 1000 J/kg K gives 200000 J/m^2 K, which a
    ''' Single holds to about seven significant digits.
    ''' </summary>
    Public outArealHeatCapacity As Single ' Areal Heat Capacity (J/m2.K)
    ' treated as a surface and a nonzero number means that the IGAP [n] boundary is treated as an air gap.
    '  Note that IGAP [N] must ALWAYS be zero as the N-th boundary is the external surface boundary
    Public outCm100 As Single       ' the Cm at 100mm


    Public fullMatData As Boolean


#End Region

#Region "3DViewport CLASS and CAMERA Control"

    Public Const shp3DLeft As Integer = 50
    Public Const shp3DTop As Integer = 15

    '3D plot
    ' Flag telling if we are dragging.
    Private mdown As Boolean
    ''' <summary>
    ''' Vector3D is a structure, so assigning one of these to another copies the three values. Later
    ''' changes to p do not show up in mLastPos.
    ''' </summary>
    Private p As System.Windows.Media.Media3D.Vector3D
    Private mLastPos As System.Windows.Media.Media3D.Vector3D
    Private delta As System.Windows.Media.Media3D.Vector3D
    Private delta2 As System.Windows.Media.Media3D.Vector3D

    Private compasscamRadius As Double
    Private myPCamera As System.Windows.Media.Media3D.PerspectiveCamera
    Private CompassCamera As System.Windows.Media.Media3D.PerspectiveCamera

    Private maxDim As Double
    ''' <summary>
    ''' MeshGeometry3D is a DependencyObject, whose Equals is sealed to reference equality, so a lookup finds only the
    ''' exact mesh instance that was added, never a clone or frozen copy. Add with a key already
    ''' present throws ArgumentException, while the indexer overwrites the stored value.
    ''' </summary>
    Private meshes As New System.Collections.Generic.Dictionary(Of System.Windows.Media.Media3D.MeshGeometry3D, Int32)

    Private hittesting As Boolean


    ''--- The Plot ---
    Private PlotOriginXPos As Integer
    Private PlotOriginYPos As Integer
    Private PlotOriginYPosRel As Integer
    Private ChartWidth As Integer
    Private ChartHeight As Integer
    Private PlotWidth As Integer
    Private PlotHeight As Integer
    ''' <summary>
    ''' When a max equals its min, a scale built from max minus min divides by zero. With Double
    ''' this yields Infinity or NaN rather than an exception, and points holding NaN do not draw.
    ''' </summary>
    Private minTemp As Double
    Private maxTemp As Double
    Private minFlux As Double
    Private maxFlux As Double
    Private minLoad As Double
    Private maxLoad As Double
    Private OKtoPlot As Boolean
    Private OKtoPlotFlux As Boolean
    Private OKtoPlotLoad As Boolean

    'Drawing Constants
    Public Const shpGlazedTop As Integer = 0
    Public Const shpGlazedWidth As Integer = 9
    Public Const shpGlazedHeight As Integer = 50
    Public Const shpGapWidth As Integer = 27
    Public Const shpElementWidth As Integer = 30

    Private Const picElem_InnerSkinPosition As Integer = 264

    'Drawing Variables
    Public picMod_InnermostGlazingPosition As Integer
    Public picMod_ElementPosition As Integer

    Private Const picMod_ElementWidth As Integer = 15
    Private Const picMod_slatGap As Integer = 8
    Public picMod_TotalElementHeight As Integer

    'User Defined Variables
    Public MouseOverModule As Integer
    Public ActiveModule As Integer
    Public MouseOverElement As Integer
    Public ActiveElement As Integer

    Public LoadValues As Boolean
    Public VentLoadValues As Boolean


    Public MouseOverPane As Integer


#End Region

    'Admittance Test Variables
    ''' <summary>
    ''' One error code for each of the six surfaces. GET_GLASS takes a single Integer by reference,
    ''' so only one element can be passed per call.
    ''' </summary>
    Public Get_glassIERR(5) As Integer
    Public sngDisplayGain(intGainCategories - 1) As Single



End Class
