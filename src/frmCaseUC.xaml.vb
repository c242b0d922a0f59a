Imports System.Resources
Imports System.Windows.Controls
Imports Microsoft.Win32
Imports System.Windows
Imports System.Math
Imports System.Printing
Imports System.Windows.Printing
Imports System.Windows.Media
Imports System.Windows.Media.Effects
Imports System.Data.SqlClient
Imports System.Globalization.CultureInfo
Imports System.Globalization.NumberFormatInfo
Imports System.Windows.Visibility
Imports System.Data.SqlServerCe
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
    Public Const sngUTripleGlazed As Single = 1.54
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

    ''' <summary>
    ''' WithEvents lets Handles clauses in this class attach to these controls. Assigning another
    ''' object to one of these fields detaches those handlers from the old object and attaches them
    ''' to the new one. Setting a field to Nothing detaches them.
    ''' </summary>
    Friend WithEvents tbCaseName As System.Windows.Controls.TextBlock
    Friend WithEvents txtCaseName As System.Windows.Controls.TextBox
    Friend WithEvents tbCreatedBy As System.Windows.Controls.TextBlock
    Friend WithEvents txtCreatedBy As System.Windows.Controls.TextBox
    Friend WithEvents tbDate As System.Windows.Controls.TextBlock
    Friend WithEvents txtDate As System.Windows.Controls.TextBox
    Friend WithEvents TabControl1 As System.Windows.Controls.TabControl
    Friend WithEvents tbTabHeaderDataInput As System.Windows.Controls.TextBlock
    Friend WithEvents rbModeTemp As System.Windows.Controls.RadioButton
    Friend WithEvents rbModeCool As System.Windows.Controls.RadioButton
    Friend WithEvents ExpSite As System.Windows.Controls.Expander
    Friend WithEvents warn_ExpSiteData As PDA.myCustomControl.warn_tick_Parent
    Friend WithEvents warn_ClimateComboExp As PDA.myCustomControl.warn_tick
    Friend WithEvents cmdNewLocation As System.Windows.Controls.Button
    Friend WithEvents stackLatitude As System.Windows.Controls.StackPanel
    Friend WithEvents stacktrackLatitudeScale As System.Windows.Controls.StackPanel
    Friend WithEvents tbLatitudeSpacer As System.Windows.Controls.TextBlock
    Friend WithEvents stackAltitude As System.Windows.Controls.StackPanel
    ''' <summary>
    ''' ScrollBar.Value is likewise coerced into Minimum..Maximum. In a vertical ScrollBar the up
    ''' arrow lowers Value by SmallChange, so a spinner that should count up on the up arrow needs
    ''' its sign reversed.
    ''' </summary>
    Friend WithEvents scrollAltitudeExp As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents tbAltitudeUnits As System.Windows.Controls.TextBlock
    Friend WithEvents tbAltitudeSpacer As System.Windows.Controls.TextBlock
    Friend WithEvents stackGroundTemp As System.Windows.Controls.StackPanel
    Friend WithEvents warn_GroundTempExp As PDA.myCustomControl.warn_tick
    Friend WithEvents txtGroundTempExp As System.Windows.Controls.TextBox
    Friend WithEvents scrollGroundTempExp As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents tbGroundTempUnits As System.Windows.Controls.TextBlock
    Friend WithEvents tbGroundTempSpacer As System.Windows.Controls.TextBlock
    Friend WithEvents warn_MonthComboExp As PDA.myCustomControl.warn_tick
    Friend WithEvents rbTypical As System.Windows.Controls.RadioButton
    Friend WithEvents rbWarm As System.Windows.Controls.RadioButton
    Friend WithEvents stackMaxDryBulbExp As System.Windows.Controls.StackPanel
    Friend WithEvents warn_MaxDryBulbExp As PDA.myCustomControl.warn_tick
    Friend WithEvents txtMaxDryBulbExp As System.Windows.Controls.TextBox
    Friend WithEvents scrollMaxDryBulbExp As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents tbMaxDryBulbExpUnits As System.Windows.Controls.TextBlock
    Friend WithEvents tbMaxDryBulbExpSpacer As System.Windows.Controls.TextBlock
    Friend WithEvents stackMinDryBulbExp As System.Windows.Controls.StackPanel
    Friend WithEvents warn_MinDryBulbExp As PDA.myCustomControl.warn_tick
    Friend WithEvents txtMinDryBulbExp As System.Windows.Controls.TextBox
    Friend WithEvents scrollMinDryBulbExp As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents tbMinDryBulbExpSpacer As System.Windows.Controls.TextBlock
    Friend WithEvents stackTimeMaxDryBulbExp As System.Windows.Controls.StackPanel
    Friend WithEvents warn_TimeMaxDryBulbExp As PDA.myCustomControl.warn_tick
    Friend WithEvents trackTimeMaxExp As System.Windows.Controls.Slider
    Friend WithEvents txtTimeMaxDryBulbExp As System.Windows.Controls.TextBox
    Friend WithEvents stacktrackTimeDryBulbExtrema As System.Windows.Controls.StackPanel
    Friend WithEvents stackTimeMinDryBulbExp As System.Windows.Controls.StackPanel
    Friend WithEvents warn_TimeMinDryBulbExp As PDA.myCustomControl.warn_tick
    Friend WithEvents trackTimeMinExp As System.Windows.Controls.Slider
    Friend WithEvents txtTimeMinDryBulbExp As System.Windows.Controls.TextBox
    Friend WithEvents tbTimeDryBulbExtremaSpacer As System.Windows.Controls.TextBlock
    Friend WithEvents txtClimateChange As System.Windows.Controls.TextBox
    Friend WithEvents scrollClimateChange As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents ExpBuildingData1 As System.Windows.Controls.Expander
    Friend WithEvents warn_ExpBuildingData As PDA.myCustomControl.warn_tick_Parent
    Friend WithEvents lblLengthExp As System.Windows.Controls.TextBlock
    Friend WithEvents warn_lengthExp As PDA.myCustomControl.warn_tick
    Friend WithEvents txtPDALengthExp As System.Windows.Controls.TextBox
    Friend WithEvents scrollPDALengthExp As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents lblLengthUnitsExp As System.Windows.Controls.TextBlock
    Friend WithEvents lblDepthExp As System.Windows.Controls.TextBlock
    Friend WithEvents warn_depthExp As PDA.myCustomControl.warn_tick
    Friend WithEvents txtPDADepthExp As System.Windows.Controls.TextBox
    Friend WithEvents scrollPDADepthExp As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents lblDepthUnitsExp As System.Windows.Controls.TextBlock
    Friend WithEvents lblHeightExp As System.Windows.Controls.TextBlock
    Friend WithEvents warn_heightExp As PDA.myCustomControl.warn_tick
    Friend WithEvents txtPDAHeightExp As System.Windows.Controls.TextBox
    Friend WithEvents scrollPDAHeightExp As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents lblHeightUnitsExp As System.Windows.Controls.TextBlock
    Friend WithEvents lblOrientationExp As System.Windows.Controls.TextBlock
    Friend WithEvents warn_orientExp As PDA.myCustomControl.warn_tick
    Friend WithEvents trackPDAOrientationExp As System.Windows.Controls.Slider
    Friend WithEvents lblOrientationUnitsExp As System.Windows.Controls.TextBlock
    Friend WithEvents ExpGains1 As System.Windows.Controls.Expander
    Friend WithEvents warn_ExpGains As PDA.myCustomControl.warn_tick_Parent
    Friend WithEvents lblOccupantsExp As System.Windows.Controls.TextBlock
    Friend WithEvents warn_OccupantsExp As PDA.myCustomControl.warn_tick
    Friend WithEvents comboOccupants As System.Windows.Controls.ComboBox
    Friend WithEvents txtOccupantsExp As System.Windows.Controls.TextBox
    Friend WithEvents scrollOccupantsExp As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents txtDisplayOccupantsPower As System.Windows.Controls.TextBox
    Friend WithEvents lblOccupantsOnExp As System.Windows.Controls.TextBlock
    Friend WithEvents warn_OccupantsOnExp As PDA.myCustomControl.warn_tick
    Friend WithEvents trackOccupantsOnExp As System.Windows.Controls.Slider
    Friend WithEvents txtOccupantsOnExp As System.Windows.Controls.TextBox
    Friend WithEvents lblOccupantsOffExp As System.Windows.Controls.TextBlock
    Friend WithEvents warn_OccupantsOffExp As PDA.myCustomControl.warn_tick
    Friend WithEvents trackOccupantsOffExp As System.Windows.Controls.Slider
    Friend WithEvents txtOccupantsOffExp As System.Windows.Controls.TextBox
    Friend WithEvents lblComputersExp As System.Windows.Controls.TextBlock
    Friend WithEvents warn_ComputersExp As PDA.myCustomControl.warn_tick
    Friend WithEvents comboComputers As System.Windows.Controls.ComboBox
    Friend WithEvents txtComputersExp As System.Windows.Controls.TextBox
    Friend WithEvents scrollComputersExp As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents txtDisplayComputersPower As System.Windows.Controls.TextBox
    Friend WithEvents lblComputersOnExp As System.Windows.Controls.TextBlock
    Friend WithEvents warn_ComputersOnExp As PDA.myCustomControl.warn_tick
    Friend WithEvents trackComputersOnExp As System.Windows.Controls.Slider
    Friend WithEvents txtComputersOnExp As System.Windows.Controls.TextBox
    Friend WithEvents lblComputersOffExp As System.Windows.Controls.TextBlock
    Friend WithEvents warn_ComputersOffExp As PDA.myCustomControl.warn_tick
    Friend WithEvents trackComputersOffExp As System.Windows.Controls.Slider
    Friend WithEvents txtComputersOffExp As System.Windows.Controls.TextBox
    Friend WithEvents lblLightsExp As System.Windows.Controls.TextBlock
    Friend WithEvents warn_LightsExp As PDA.myCustomControl.warn_tick
    Friend WithEvents comboLights As System.Windows.Controls.ComboBox
    Friend WithEvents txtLightsExp As System.Windows.Controls.TextBox
    Friend WithEvents scrollLightsExp As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents txtDisplayLightsPower As System.Windows.Controls.TextBox
    Friend WithEvents lblLightsOnExp As System.Windows.Controls.TextBlock
    Friend WithEvents warn_LightsOnExp As PDA.myCustomControl.warn_tick
    Friend WithEvents trackLightsOnExp As System.Windows.Controls.Slider
    Friend WithEvents txtLightsOnExp As System.Windows.Controls.TextBox
    Friend WithEvents lblLightsOffExp As System.Windows.Controls.TextBlock
    Friend WithEvents warn_LightsOffExp As PDA.myCustomControl.warn_tick
    Friend WithEvents trackLightsOffExp As System.Windows.Controls.Slider
    Friend WithEvents txtLightsOffExp As System.Windows.Controls.TextBox
    Friend WithEvents ExpVentilation1 As System.Windows.Controls.Expander
    Friend WithEvents warn_ExpVent As PDA.myCustomControl.warn_tick_Parent
    Friend WithEvents stackVariableVent As System.Windows.Controls.StackPanel
    Friend WithEvents tbInfiltration As System.Windows.Controls.TextBlock
    Friend WithEvents warn_InfiltrationRateExp As PDA.myCustomControl.warn_tick
    Friend WithEvents comboInfiltration As System.Windows.Controls.ComboBox
    Friend WithEvents txtInfiltrationExp As System.Windows.Controls.TextBox
    Friend WithEvents scrollInfiltrationExp As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents tbInfiltrationUnits As System.Windows.Controls.TextBlock
    Friend WithEvents txtInfach As System.Windows.Controls.TextBox
    Friend WithEvents txtInfLitresPerSecPerPerson As System.Windows.Controls.TextBox
    Friend WithEvents lblVentExp As System.Windows.Controls.TextBlock
    Friend WithEvents warn_VentRateExp As PDA.myCustomControl.warn_tick
    Friend WithEvents comboVent As System.Windows.Controls.ComboBox
    Friend WithEvents txtVentExp As System.Windows.Controls.TextBox
    Friend WithEvents scrollVentExp As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents lblVentUnitsExp As System.Windows.Controls.TextBlock
    Friend WithEvents txtLitresPerSec As System.Windows.Controls.TextBox
    Friend WithEvents txtLitresPerSecUnits As System.Windows.Controls.TextBlock
    Friend WithEvents txtLitresPerSecPerPerson As System.Windows.Controls.TextBox
    Friend WithEvents txtLitresPerSecPerPersonUnits As System.Windows.Controls.TextBlock
    Friend WithEvents lblVentOnExp As System.Windows.Controls.TextBlock
    Friend WithEvents warn_VentOnExp As PDA.myCustomControl.warn_tick
    Friend WithEvents trackVentOnExp As System.Windows.Controls.Slider
    Friend WithEvents txtVentOnExp As System.Windows.Controls.TextBox
    Friend WithEvents lblVentOffExp As System.Windows.Controls.TextBlock
    Friend WithEvents warn_VentOffExp As PDA.myCustomControl.warn_tick
    Friend WithEvents trackVentOffExp As System.Windows.Controls.Slider
    Friend WithEvents txtVentOffExp As System.Windows.Controls.TextBox
    Friend WithEvents StackConstantVent As System.Windows.Controls.StackPanel
    Friend WithEvents tbConstVent As System.Windows.Controls.TextBlock
    Friend WithEvents warn_ConstVentRate As PDA.myCustomControl.warn_tick
    Friend WithEvents comboConstVent As System.Windows.Controls.ComboBox
    Friend WithEvents txtConstVent As System.Windows.Controls.TextBox
    Friend WithEvents scrollConstVent As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents tbConstVentUnits As System.Windows.Controls.TextBlock
    Friend WithEvents ExpSurface As System.Windows.Controls.Expander
    Friend WithEvents warn_ExpSurfaceProps As PDA.myCustomControl.warn_tick_Parent
    Friend WithEvents lblSelectedSurfaceExp As System.Windows.Controls.TextBlock
    Friend WithEvents warn_materialcomboExp As PDA.myCustomControl.warn_tick
    Friend WithEvents comboSurfaceExp As System.Windows.Controls.ComboBox
    Friend WithEvents warn_internalExp As PDA.myCustomControl.warn_tick
    Friend WithEvents rbInternalExp As System.Windows.Controls.RadioButton
    Friend WithEvents rbExternalExp As System.Windows.Controls.RadioButton
    Friend WithEvents validOneExternal As System.Windows.Controls.TextBlock
    Friend WithEvents btnCopyMaterial As System.Windows.Controls.Button
    Friend WithEvents btnCopyIntMaterial As System.Windows.Controls.Button
    Friend WithEvents btnCopyExtMaterial As System.Windows.Controls.Button
    Friend WithEvents cbContainsWindowExp As System.Windows.Controls.CheckBox
    Friend WithEvents lblWindowLengthExp As System.Windows.Controls.TextBlock
    Friend WithEvents lblWindowLengthUnitsExp As System.Windows.Controls.TextBlock
    Friend WithEvents lblWindowHeightExp As System.Windows.Controls.TextBlock
    Friend WithEvents lblWindowHeightUnitsExp As System.Windows.Controls.TextBlock
    Friend WithEvents lblGlazingTypeExp As System.Windows.Controls.TextBlock
    Friend WithEvents lblUValue1Exp As System.Windows.Controls.TextBlock
    Friend WithEvents trackUValueExp As System.Windows.Controls.Slider
    Friend WithEvents lblUVAL1Exp As System.Windows.Controls.TextBox
    Friend WithEvents lblPDAUnits4Exp As System.Windows.Controls.TextBlock
    Friend WithEvents validGlazingUg As System.Windows.Controls.TextBlock
    Friend WithEvents lblgValue1Exp As System.Windows.Controls.TextBlock
    Friend WithEvents trackgValueExp As System.Windows.Controls.Slider
    Friend WithEvents lblgVAL1Exp As System.Windows.Controls.TextBox
    Friend WithEvents ExpShades As System.Windows.Controls.Expander
    Friend WithEvents lblShdDepthExp As System.Windows.Controls.TextBlock
    Friend WithEvents lblShdDistExp As System.Windows.Controls.TextBlock
    Friend WithEvents lblLeftFinExp As System.Windows.Controls.TextBlock
    Friend WithEvents lblRightFinExp As System.Windows.Controls.TextBlock
    Friend WithEvents lblOverhangExp As System.Windows.Controls.TextBlock
    Friend WithEvents lblSillExp As System.Windows.Controls.TextBlock
    Friend WithEvents ExpBlinds As System.Windows.Controls.Expander
    Friend WithEvents lblBlindTypeExp As System.Windows.Controls.TextBlock
    Friend WithEvents stackBlindPos As System.Windows.Controls.StackPanel
    Friend WithEvents lblBlindsLocationExp As System.Windows.Controls.TextBlock
    Friend WithEvents rbUYConstruction As System.Windows.Controls.RadioButton
    Friend WithEvents txtUYWarning As System.Windows.Controls.TextBlock
    ''' <summary>
    ''' A DataGridComboBoxColumn is not part of the visual tree, so a Binding on its ItemsSource
    ''' cannot reach the grid's DataContext. Its list has to be set from code or from a static
    ''' resource.
    ''' </summary>
    Friend WithEvents MaterialComboExp As System.Windows.Controls.DataGridComboBoxColumn
    Friend WithEvents lblUVALUnitsExp As System.Windows.Controls.TextBlock
    Friend WithEvents lblYVALUnitsExp As System.Windows.Controls.TextBlock
    Friend WithEvents ExpAdmittance As System.Windows.Controls.Expander
    Friend WithEvents lblAdmittanceTitleExp As System.Windows.Controls.TextBlock
    Friend WithEvents rbConstructionInternal As System.Windows.Controls.RadioButton
    Friend WithEvents rbConstructionCeiling As System.Windows.Controls.RadioButton
    Friend WithEvents lblLagYUnitsExp As System.Windows.Controls.TextBlock
    Friend WithEvents lblLagDFactUnitsExp As System.Windows.Controls.TextBlock
    Friend WithEvents lblSFLagUnitsExp As System.Windows.Controls.TextBlock
    Friend WithEvents lblArealHeatCapUnitsExp As System.Windows.Controls.TextBlock
    ''' <summary>
    ''' A Canvas does not clip its children by default (ClipToBounds is False). A line plotted
    ''' beyond the axis range draws outside the panel unless clipping is turned on. The same holds
    ''' for the flux, load and case result canvases.
    ''' </summary>
    Friend WithEvents pnlAdmittanceResults As System.Windows.Controls.Canvas
    Friend WithEvents txtInsufDataForAdmitResults As System.Windows.Controls.TextBlock
    Friend WithEvents tabDetailedResults As System.Windows.Controls.TabItem
    Friend WithEvents tbTabHeaderHeatBalance As System.Windows.Controls.TextBlock
    Friend WithEvents pnlLoadResults As System.Windows.Controls.Canvas
    Friend WithEvents txtInsufDataForLoadResults As System.Windows.Controls.TextBlock
    Friend WithEvents cbLoadAutoscale As System.Windows.Controls.CheckBox
    Friend WithEvents txtLoadMinY1 As System.Windows.Controls.TextBox
    Friend WithEvents txtLoadMaxY1 As System.Windows.Controls.TextBox
    Friend WithEvents pnlFluxResults As System.Windows.Controls.Canvas
    Friend WithEvents txtInsufDataForFluxResults As System.Windows.Controls.TextBlock
    Friend WithEvents cbFluxAutoscale As System.Windows.Controls.CheckBox
    Friend WithEvents txtFluxMinY1 As System.Windows.Controls.TextBox
    Friend WithEvents txtFluxMaxY1 As System.Windows.Controls.TextBox
    Friend WithEvents tbTabHeaderSettings As System.Windows.Controls.TextBlock
    Friend WithEvents warn_Advanced As PDA.myCustomControl.warn_tick_Parent
    Friend WithEvents warn_OccupantPower As PDA.myCustomControl.warn_tick
    Friend WithEvents txtOccupantPower As System.Windows.Controls.TextBox
    Friend WithEvents scrollOccupantPower As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents tbGroundReflectance As System.Windows.Controls.TextBlock
    Friend WithEvents scrollGroundReflectanceExp As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents warn_IntSurfRes As PDA.myCustomControl.warn_tick
    Friend WithEvents txtIntSurfResVert As System.Windows.Controls.TextBox
    Friend WithEvents scrollIntSurfResVert As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents txtIntSurfResHoriz As System.Windows.Controls.TextBox
    Friend WithEvents scrollIntSurfResHoriz As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents warn_ExtSurfRes As PDA.myCustomControl.warn_tick
    Friend WithEvents txtExtSurfResVert As System.Windows.Controls.TextBox
    Friend WithEvents scrollExtSurfResVert As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents txtExtSurfResHoriz As System.Windows.Controls.TextBox
    Friend WithEvents scrollExtSurfResHoriz As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents txtPcgRad As System.Windows.Controls.TextBox
    Friend WithEvents stackMinFreshAir As System.Windows.Controls.StackPanel
    Friend WithEvents warn_FreshAirExp As PDA.myCustomControl.warn_tick
    Friend WithEvents txtFreshAirExp As System.Windows.Controls.TextBox
    Friend WithEvents scrollFreshAirExp As System.Windows.Controls.Primitives.ScrollBar
    Friend WithEvents txtFreshAirLitresPerSec As System.Windows.Controls.TextBox
    Friend WithEvents txtFreshAirLitresPerSecPerPerson As System.Windows.Controls.TextBox
    Friend WithEvents cmdRestoreDefaults As System.Windows.Controls.Button
    Friend WithEvents lblSiteTitle As System.Windows.Controls.TextBlock
    Friend WithEvents warn_Latitude As PDA.myCustomControl.warn_tick
    Friend WithEvents txtLatitude As System.Windows.Controls.TextBox
    Friend WithEvents warn_Altitude As PDA.myCustomControl.warn_tick
    Friend WithEvents txtAltitude As System.Windows.Controls.TextBox
    Friend WithEvents warn_GroundReflectance As PDA.myCustomControl.warn_tick
    Friend WithEvents txtGroundReflectance As System.Windows.Controls.TextBox
    Friend WithEvents lblTurbidity As System.Windows.Controls.TextBlock
    Friend WithEvents cmbTurbidity As System.Windows.Controls.ComboBox
    Friend WithEvents lblClimateTitle As System.Windows.Controls.TextBlock
    Friend WithEvents cmbClimateData As System.Windows.Controls.ComboBox
    Friend WithEvents warn_ClimateCombo As PDA.myCustomControl.warn_tick
    Friend WithEvents cmdAddCustom As System.Windows.Controls.Button
    Friend WithEvents cmbMonth As System.Windows.Controls.ComboBox
    Friend WithEvents cmdChangeName As System.Windows.Controls.Button
    Friend WithEvents cmdDelete As System.Windows.Controls.Button
    Friend WithEvents txtMinDryBulb As System.Windows.Controls.TextBox
    Friend WithEvents txtTimeMinDryBulb As System.Windows.Controls.TextBox
    Friend WithEvents txtMaxDryBulb As System.Windows.Controls.TextBox
    Friend WithEvents txtTimeMaxDryBulb As System.Windows.Controls.TextBox
    Friend WithEvents txtDirectSolarFactor As System.Windows.Controls.TextBox
    Friend WithEvents txtDiffuseSolarFactor As System.Windows.Controls.TextBox
    Friend WithEvents txtCloudiness As System.Windows.Controls.TextBox
    Friend WithEvents cmdCustomise As System.Windows.Controls.Button
    Friend WithEvents Image12 As System.Windows.Controls.Image
    Friend WithEvents Image2 As System.Windows.Controls.Image
    Friend WithEvents Image13 As System.Windows.Controls.Image
    Friend WithEvents lblLength As System.Windows.Controls.TextBlock
    Friend WithEvents lblDepth As System.Windows.Controls.TextBlock
    Friend WithEvents lblHeight As System.Windows.Controls.TextBlock
    Friend WithEvents lblOrientation As System.Windows.Controls.TextBlock
    Friend WithEvents txtPDALength As System.Windows.Controls.TextBox
    Friend WithEvents txtPDADepth As System.Windows.Controls.TextBox
    Friend WithEvents txtPDAHeight As System.Windows.Controls.TextBox
    Friend WithEvents txtPDAOrientation As System.Windows.Controls.TextBox
    Friend WithEvents lblLengthUnits As System.Windows.Controls.TextBlock
    Friend WithEvents lblDepthUnits As System.Windows.Controls.TextBlock
    Friend WithEvents lblHeightUnits As System.Windows.Controls.TextBlock
    Friend WithEvents lblOrientationUnits As System.Windows.Controls.TextBlock
    Friend WithEvents warn_length As PDA.myCustomControl.warn_tick
    Friend WithEvents warn_depth As PDA.myCustomControl.warn_tick
    Friend WithEvents warn_height As PDA.myCustomControl.warn_tick
    Friend WithEvents warn_orient As PDA.myCustomControl.warn_tick
    ''' <summary>
    ''' WPF radio buttons exclude each other only within the same parent panel, or within the same
    ''' GroupName when one is set. optVentConstant/optVentHourly and optConstant/optHourly stay
    ''' independent only while they sit in separate groups.
    ''' </summary>
    Friend WithEvents optVentConstant As System.Windows.Controls.RadioButton
    Friend WithEvents optVentHourly As System.Windows.Controls.RadioButton
    ''' <summary>
    ''' The 24 hourly boxes are numbered 1 to 24, not 0 to 23, so mapping them onto a zero-based
    ''' array means subtracting one. Their declaration order here has no effect.
    ''' </summary>
    Friend WithEvents txtVentHourValue1 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue2 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue3 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue4 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue5 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue6 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue7 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue8 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue9 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue10 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue11 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue12 As System.Windows.Controls.TextBox
    Friend WithEvents warn_VentRate As PDA.myCustomControl.warn_tick
    Friend WithEvents txtVentConstant As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue13 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue14 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue15 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue16 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue17 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue18 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue19 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue20 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue21 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue22 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue23 As System.Windows.Controls.TextBox
    Friend WithEvents txtVentHourValue24 As System.Windows.Controls.TextBox
    Friend WithEvents optConstant As System.Windows.Controls.RadioButton
    Friend WithEvents txtConstant As System.Windows.Controls.TextBox
    Friend WithEvents optHourly As System.Windows.Controls.RadioButton
    Friend WithEvents warn_intTemp As PDA.myCustomControl.warn_tick
    ''' <summary>
    ''' Numbered 1 to 24, as with the ventilation hours above.
    ''' </summary>
    Friend WithEvents txtHourValue1 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue2 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue3 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue4 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue5 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue6 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue7 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue8 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue9 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue10 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue11 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue12 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue13 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue14 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue15 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue16 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue17 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue18 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue19 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue20 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue21 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue22 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue23 As System.Windows.Controls.TextBox
    Friend WithEvents txtHourValue24 As System.Windows.Controls.TextBox
    Friend WithEvents warn_tabPDA As PDA.myCustomControl.warn_tick_Parent
    Friend WithEvents SiteImage12 As System.Windows.Controls.Image
    Friend WithEvents SiteImage2 As System.Windows.Controls.Image
    Friend WithEvents SiteImage13 As System.Windows.Controls.Image
    Friend WithEvents lblSurfaceTitle As System.Windows.Controls.TextBlock
    Friend WithEvents comboSurface As System.Windows.Controls.ComboBox
    Friend WithEvents rbInternal As System.Windows.Controls.RadioButton
    Friend WithEvents rbExternal As System.Windows.Controls.RadioButton
    Friend WithEvents cbContainsWindow As System.Windows.Controls.CheckBox
    Friend WithEvents txtWindowLength As System.Windows.Controls.TextBox
    Friend WithEvents txtWindowHeight As System.Windows.Controls.TextBox
    Friend WithEvents comboGlazingType As System.Windows.Controls.ComboBox
    Friend WithEvents lblUValue1 As System.Windows.Controls.TextBlock
    Friend WithEvents trackUValue As System.Windows.Controls.Slider
    Friend WithEvents lblUVAL1 As System.Windows.Controls.TextBlock
    Friend WithEvents lblPDAUnits4 As System.Windows.Controls.TextBlock
    Friend WithEvents lblgValue1 As System.Windows.Controls.TextBlock
    Friend WithEvents trackgValue As System.Windows.Controls.Slider
    Friend WithEvents lblgVAL1 As System.Windows.Controls.TextBlock
    Friend WithEvents lblAdmittanceTitle As System.Windows.Controls.TextBlock
    Friend WithEvents lblUVAl As System.Windows.Controls.TextBlock
    Friend WithEvents lblYVAl As System.Windows.Controls.TextBlock
    Friend WithEvents lblLagYVAl As System.Windows.Controls.TextBlock
    Friend WithEvents lblDFactVAl As System.Windows.Controls.TextBlock
    Friend WithEvents lblLagdfactVAl As System.Windows.Controls.TextBlock
    Friend WithEvents lblSFVAl As System.Windows.Controls.TextBlock
    Friend WithEvents lblSFLagVAl As System.Windows.Controls.TextBlock
    Friend WithEvents lblArealHeatCapVAL As System.Windows.Controls.TextBlock
    Friend WithEvents lblUVALUnits As System.Windows.Controls.TextBlock
    Friend WithEvents lblYVALUnits As System.Windows.Controls.TextBlock
    Friend WithEvents lblLagYUnits As System.Windows.Controls.TextBlock
    Friend WithEvents lblLagDFactUnits As System.Windows.Controls.TextBlock
    Friend WithEvents lblSFLagUnits As System.Windows.Controls.TextBlock
    Friend WithEvents lblArealHeatCapUnits As System.Windows.Controls.TextBlock
    Friend WithEvents txtRadius As System.Windows.Controls.TextBlock
    Friend WithEvents warn_materialcombo As PDA.myCustomControl.warn_tick
    Friend WithEvents lblShadesTitle As System.Windows.Controls.TextBlock
    Friend WithEvents txtLeftFinDepth As System.Windows.Controls.TextBox
    Friend WithEvents txtLeftFinDist As System.Windows.Controls.TextBox
    Friend WithEvents txtRightFinDepth As System.Windows.Controls.TextBox
    Friend WithEvents txtRightFinDist As System.Windows.Controls.TextBox
    Friend WithEvents txtOverhangDepth As System.Windows.Controls.TextBox
    Friend WithEvents txtOverhangDist As System.Windows.Controls.TextBox
    Friend WithEvents txtSillDepth As System.Windows.Controls.TextBox
    Friend WithEvents txtSillDist As System.Windows.Controls.TextBox
    Friend WithEvents lblBlindsTitle As System.Windows.Controls.TextBlock
    Friend WithEvents cmbBlind As System.Windows.Controls.ComboBox
    Friend WithEvents lblBlindsLocation As System.Windows.Controls.TextBlock
    Friend WithEvents rbBlindInternal As System.Windows.Controls.RadioButton
    Friend WithEvents rbBlindExternal As System.Windows.Controls.RadioButton
    Friend WithEvents lblBlindAngle As System.Windows.Controls.TextBlock
    Friend WithEvents trackBlindAngle As System.Windows.Controls.Slider
    Friend WithEvents txtBlindAngle As System.Windows.Controls.TextBox
    Friend WithEvents lblBlindAngleUnit As System.Windows.Controls.TextBlock
    Friend WithEvents lblBlindWidth As System.Windows.Controls.TextBlock
    Friend WithEvents txtBlindWidth As System.Windows.Controls.TextBox
    Friend WithEvents lblBlindWidthUnit As System.Windows.Controls.TextBlock
    Friend WithEvents lblBlindSpacing As System.Windows.Controls.TextBlock
    Friend WithEvents txtBlindSpacing As System.Windows.Controls.TextBox
    Friend WithEvents lblBlindSpacingUnit As System.Windows.Controls.TextBlock
    Friend WithEvents lblBlindLevel As System.Windows.Controls.TextBlock
    Friend WithEvents txtBlindLevel As System.Windows.Controls.TextBox
    Friend WithEvents lblBlindLevelUnit As System.Windows.Controls.TextBlock
    Friend WithEvents lblIERR As System.Windows.Controls.TextBlock
    Friend WithEvents lblTAIRSSWAvg As System.Windows.Controls.TextBlock
    Friend WithEvents lblIERRVAL As System.Windows.Controls.TextBlock
    Friend WithEvents lblTAIRSSWAvgVAL As System.Windows.Controls.TextBlock
    Friend WithEvents btnResetView As System.Windows.Controls.Button
    Friend WithEvents Button1 As System.Windows.Controls.Button
    Friend WithEvents BorderViewport As System.Windows.Controls.Border
    Friend WithEvents AWPerspectiveCamera As System.Windows.Media.Media3D.PerspectiveCamera
    Friend WithEvents rotZ As System.Windows.Media.Media3D.AxisAngleRotation3D

    Friend WithEvents CompassrotZ As System.Windows.Media.Media3D.AxisAngleRotation3D
    Friend WithEvents txtInsufDataForModel As System.Windows.Controls.TextBlock
    Friend WithEvents cmdSSheet As System.Windows.Controls.Button
    Friend WithEvents chkMatDraw As System.Windows.Controls.CheckBox
    Friend WithEvents chkDimDraw As System.Windows.Controls.CheckBox
    Friend WithEvents lblmdown As System.Windows.Controls.Label
    Friend WithEvents lbldelta As System.Windows.Controls.Label
    Friend WithEvents lbllastpos As System.Windows.Controls.Label
    Friend WithEvents lbldelta2 As System.Windows.Controls.Label
    Friend WithEvents txtDirnX As System.Windows.Controls.TextBlock
    Friend WithEvents txtDirnY As System.Windows.Controls.TextBlock
    Friend WithEvents txtDirnZ As System.Windows.Controls.TextBlock
    Friend WithEvents BorderResults As System.Windows.Controls.Border
    Friend WithEvents pnlPDAResults As System.Windows.Controls.Canvas
    Friend WithEvents txtInsufDataForPlotResults As System.Windows.Controls.TextBlock

End Class
