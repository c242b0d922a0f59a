' Holds every input of one modelled case. That covers six surfaces with layered constructions,
' glazing and blinds; 24-entry hourly schedules; three gain slots; site, plant and
' ventilated-facade settings; and a list of monthly climate data sets. New gives each value a
' default from module-level constants, or -999 or 0 where none is given, and builds the default
' constructions. Climate sets live in a 12-by-N array that AddCustomCliDat grows and
' DeleteCustomCliDat shrinks, and both keep NumberOfCliDats in step as the count. CopyFrom copies
' another case into this one, appending its climate sets and non-default constructions.
' DefaultCase fills a case from an XML file of defaults.
Option Strict Off
Option Explicit On

Imports System.Xml

Public Class CaseData
    Public CaseFormShow As Boolean = False

    ''' <summary>
    ''' Bound for the per-surface loops in New and CopyFrom; New sets it to 6, which covers every
    ''' slot of the arrays bounded at 5.
    ''' </summary>
    Public intNumb_Surfaces As Integer

    Public NLAY_in(5) As Integer

    ''' <summary>
    ''' Two entries each; New fills both from module-level default arrays and CopyFrom copies both.
    ''' </summary>
    Public Rso_in(1) As Single
    Public Rsi_in(1) As Single

    Public sngCalcMode As Single

    Public Altitude As Single
    Public GroundTemp As Single
    Public GroundReflectance As Single
    Public Latitude As Single

    Public PDALength As Single
    Public PDADepth As Single
    Public PDAHeight As Single

    Public PDAOrientation(5) As Single

    Public sngAWall(5) As Single
    Public sngIAMWARM As Single
    Public sngClimateChange As Single
    Public sngIAMEXT(5) As Single

    ''' <summary>
    ''' Indexed by surface, then layer, with room for 24 layers per surface; New sets every layer to
    ''' -999, so a layer with no entry reads -999.
    ''' </summary>
    Public sngThickness(5, 23) As Single
    ''' <summary>
    ''' Declared As Single despite its prefix, so IDs are stored as Single values; indexed by
    ''' surface and layer like sngThickness.
    ''' </summary>
    Public intWallMaterialID(5, 23) As Single

    Public sngSWAbsorb(5) As Single

    Public sngUValue(5) As Single
    Public sngYValue(5) As Single
    Public sngLagY(5) As Single
    Public sngDFact(5) As Single
    Public sngLagDFact(5) As Single
    Public sngSF(5) As Single
    Public sngSFLag(5) As Single
    Public sngArealHeatCap(5) As Single
    Public sngKVAL(5) As Single

    ''' <summary>
    ''' The first intNoDefaultConstructions entries are the defaults built in New; entries after
    ''' them are the ones CopyFrom carries across from another case.
    ''' </summary>
    Public Constructions() As ElementData

    Public intSurfaceConstruction(5) As Integer

    ''' <summary>
    ''' Hourly arrays with index 0 to 23; New sets every entry of sngTAO, sngVentRate and sngCAGain
    ''' to -999.
    ''' </summary>
    Public sngTAO(23) As Single

    Public sngVentRate(23) As Single
    Public intVentOn As Integer
    Public intVentOff As Integer
    Public sngMaxVentRate As Single

    Public sngInfiltration As Single
    Public sngFreshAir As Single

    Public sngCAGain(23) As Single

    ''' <summary>
    ''' Index 0 to 2 picks the same gain slot across these four arrays; New sets intGain to -1 and
    ''' the other three to -999.
    ''' </summary>
    Public intGainsOn(2) As Integer
    Public intGainsOff(2) As Integer
    Public sngGainPower(2) As Single
    Public intGain(2) As Integer

    Public sngMetabolism As Single
    Public sngPcgRad As Single

    Public intTurbClass As Integer

    Public boolContainsWindow(5) As Boolean
    Public sngWindowArea(5) As Single
    Public sngWindowLength(5) As Single
    Public sngWindowHeight(5) As Single
    Public intWindowMult(5) As Integer
    Public sngSFGlass(5) As Single
    Public sngSFDelGl(5) As Single

    Public intGlazingType(5) As Integer
    Public sngGlazingUValue(5) As Single
    Public snggValue(5) As Single
    ''' <summary>
    ''' Declared with no type, so under Option Strict Off its elements are Object; New sets each to
    ''' 1.
    ''' </summary>
    Public intGLASS_NLAY(5)

    ''' <summary>
    ''' Sized 10 by 15 by 6, with the surface as the last index; New zeroes it and CopyFrom copies
    ''' it for the first intNumb_Surfaces surfaces.
    ''' </summary>
    Public sngPDA_ELEDAT(9, 14, 5) As Single
    ''' <summary>
    ''' Sized 10 by 10 by 20; New fills every entry whose first index is 6 with 100 and all other
    ''' entries with 0.
    ''' </summary>
    Public sngPDA_SHD(9, 9, 19) As Single

    Public intBlindType(5) As Integer
    Public sngIAMEXTBlind(5) As Single
    Public sngBlindAngle(5) As Single
    Public sngBlindWidth(5) As Single
    Public sngBlindSpacing(5) As Single

    Public sngBlindLevel As Single

    Public sngPlantSetPoint As Single
    Public intPlantOn As Integer
    Public intPlantOff As Integer
    Public intPlantType As Integer
    Public sngPlantPcgRad As Single

    Public intTightness As Integer
    Public intVent As Integer
    Public intBlindLevel As Integer

    Public CaseName As String
    Public CreatedBy As String
    Public CaseDate As String
    Public ShortNote As String
    Public LongNote As String

#Region "Multiple module case"
#Region "General details"
    'general
    Public IdenticalModules As Boolean 'are the modules identical    
    'facade
    Public FacadeLength As Single 'overall length of the facade (m)
    Public CavityDepth As Single 'depth of the cavity (m)
    Public Orientation As Single 'orientation of the ventilated facade - 0 is fully south facing (deg)
    Public TiltAngle As Single 'tilt angle of the ventilated facade (deg)
    'faceproperties
    Public Iterations As Integer 'number of years (max 10) over which the model is run
    'pressure          
    Public ReferenceFlowRate As Single 'Reference flow rate (l/sm) required to obtain a 1 Pa pressure drop across the length of the cavity (usually found using fan tests)
    Public PressureLossFactor As Single 'Pressure loss factor across the whole facade to correctly accounted for pressure drops across roofs, louvres, bulkheads and at junctions (default value is 1.9)

    ''' <summary>
    ''' 24 entries, read through PressureCoeffDiff and written through SetPressureCoeffDiff; an ID
    ''' outside 0 to 23 raises an index error.
    ''' </summary>
    Private PressureCoeffDiffArray(23) As Single
    Public Function PressureCoeffDiff(ByVal ID As Integer) As Single
        PressureCoeffDiff = PressureCoeffDiffArray(ID)
    End Function
    ''' <summary>
    ''' The value is first compared with empty text, then tested with IsNumeric. Empty input stores
    ''' -999. Numeric text such as "0.6" is converted to Single and stored. Any other text, such as
    ''' "abc", leaves the entry as it was.
    ''' </summary>
    Public Sub SetPressureCoeffDiff(ByVal ID As Integer, ByVal value As Object)
        If value = "" Then
            PressureCoeffDiffArray(ID) = -999
        ElseIf IsNumeric(value) Then
            PressureCoeffDiffArray(ID) = value
        End If
    End Sub

    'MinFixedHTC
    Public MinFixedHTC As Single 'Minimum convective heat transfer coefficient (W/m2K) for the projecting discharge air stream within the solar chimney
    ''' <summary>
    ''' The first index is the month, 0 to 11, and the second is the climate set, 0 to
    ''' NumberOfCliDats - 1. CopyFrom reads a set's name, Editable flag and site values from its
    ''' month-0 entry only.
    ''' </summary>
    Private CliDatArray(,) As ClimateData
    Private NumberOfCliDats As Integer 'no weather data loaded
    ''' <summary>
    ''' Returns Object, so callers reach ClimateData members through late binding.
    ''' </summary>
    Public Function CliDat(ByVal Month As Integer, ByVal Index As Integer)
        CliDat = CliDatArray(Month, Index)
    End Function
    Public Function NumOfCliDats()
        NumOfCliDats = NumberOfCliDats
    End Function

    Public IsCustomClimateData As Boolean = False
    ''' <summary>
    ''' -1 is not a valid index into the second dimension of CliDatArray.
    ''' </summary>
    Public ClimateDataIndex As Integer = -1
    Public Month As Integer = 0
    ''' <summary>
    ''' Appends a set with a fresh ClimateData for each of the 12 months and returns the new count,
    ''' so the set's index is the result minus 1. On an empty case the first call returns 1, and the
    ''' set sits at column 0. ReDim Preserve can resize only the last dimension, which is why the
    ''' set is the second index.
    ''' </summary>
    Public Function AddCustomCliDat(ByVal CliDatName As String)
        Dim i As Integer
        NumberOfCliDats += 1
        ReDim Preserve CliDatArray(11, NumberOfCliDats - 1)
        For i = 0 To 11
            CliDatArray(i, NumberOfCliDats - 1) = New ClimateData
        Next
        CliDatArray(0, NumberOfCliDats - 1).Name = CliDatName
        CliDatArray(0, NumberOfCliDats - 1).Editable = True
        AddCustomCliDat = NumberOfCliDats
    End Function
    ''' <summary>
    ''' A set whose month-0 entry is not Editable is left untouched. Otherwise every later set moves
    ''' down one column and the count drops by one. For example, with 3 sets, deleting index 1 moves
    ''' set 2 into column 1, leaving columns 0 and 1.
    ''' </summary>
    Public Sub DeleteCustomCliDat(ByVal CliDatIndex As Integer)
        Dim i, j As Integer
        If Not CliDatArray(0, CliDatIndex).Editable Then Exit Sub
        For i = CliDatIndex To NumberOfCliDats - 2
            For j = 0 To 11
                CliDatArray(j, i) = CliDatArray(j, i + 1)
            Next
        Next
        NumberOfCliDats -= 1
        ' When the count reaches 0 the array keeps its previous size, so NumberOfCliDats, not the
        ' array bound, tells how many sets are valid.
        If NumberOfCliDats > 0 Then
            ReDim Preserve CliDatArray(11, NumberOfCliDats - 1)
        End If
    End Sub

    ''' <summary>
    ''' Copies CpyCase into this case field by field; CaseName and CaseDate are not copied. The
    ''' per-surface loops use this case's intNumb_Surfaces as the bound, so both cases need the same
    ''' surface count.
    ''' </summary>
    Public Sub CopyFrom(ByVal CpyCase As CaseData)
        Dim k As Integer
        Dim Index As Object
        Dim i, j As Integer

        CreatedBy = CpyCase.CreatedBy
        ShortNote = CpyCase.ShortNote
        LongNote = CpyCase.LongNote

        'default calculation mode
        '1 = air change per hour
        '2 = air mass flow rate
        sngCalcMode = CpyCase.sngCalcMode

        PDALength = CpyCase.PDALength
        PDADepth = CpyCase.PDADepth
        PDAHeight = CpyCase.PDAHeight

        Altitude = CpyCase.Altitude
        GroundTemp = CpyCase.GroundTemp
        GroundReflectance = CpyCase.GroundReflectance
        Latitude = CpyCase.Latitude

        sngIAMWARM = CpyCase.sngIAMWARM
        sngClimateChange = CpyCase.sngClimateChange

        For i = 0 To intNumb_Surfaces - 1

            NLAY_in(i) = CpyCase.NLAY_in(i)

            sngSWAbsorb(i) = CpyCase.sngSWAbsorb(i)

            PDAOrientation(i) = CpyCase.PDAOrientation(i)

            sngAWall(i) = CpyCase.sngAWall(i)
            sngIAMEXT(i) = CpyCase.sngIAMEXT(i)

            For j = 0 To 23
                sngThickness(i, j) = CpyCase.sngThickness(i, j)
                intWallMaterialID(i, j) = CpyCase.intWallMaterialID(i, j)
            Next

            intSurfaceConstruction(i) = CpyCase.intSurfaceConstruction(i)

            boolContainsWindow(i) = CpyCase.boolContainsWindow(i)
            intGlazingType(i) = CpyCase.intGlazingType(i)
            sngGlazingUValue(i) = CpyCase.sngGlazingUValue(i)
            snggValue(i) = CpyCase.snggValue(i)
            sngUValue(i) = CpyCase.sngUValue(i)
            sngYValue(i) = CpyCase.sngYValue(i)
            sngLagY(i) = CpyCase.sngLagY(i)
            sngDFact(i) = CpyCase.sngDFact(i)
            sngLagDFact(i) = CpyCase.sngLagDFact(i)
            sngSF(i) = CpyCase.sngSF(i)
            sngSFLag(i) = CpyCase.sngSFLag(i)
            sngArealHeatCap(i) = CpyCase.sngArealHeatCap(i)
            sngKVAL(i) = CpyCase.sngKVAL(i)

            intBlindType(i) = CpyCase.intBlindType(i)
            sngIAMEXTBlind(i) = CpyCase.sngIAMEXTBlind(i)
            sngBlindAngle(i) = CpyCase.sngBlindAngle(i)
            sngBlindWidth(i) = CpyCase.sngBlindWidth(i)
            sngBlindSpacing(i) = CpyCase.sngBlindSpacing(i)
        Next

        sngBlindLevel = CpyCase.sngBlindLevel
        intBlindLevel = CpyCase.intBlindLevel

        sngPlantSetPoint = CpyCase.sngPlantSetPoint
        intPlantOn = CpyCase.intPlantOn
        intPlantOff = CpyCase.intPlantOff
        intPlantType = CpyCase.intPlantType
        sngPlantPcgRad = CpyCase.sngPlantPcgRad

        intTightness = CpyCase.intTightness
        intVent = CpyCase.intVent

        For i = 0 To 23
            sngTAO(i) = CpyCase.sngTAO(i)
            sngVentRate(i) = CpyCase.sngVentRate(i)
            sngCAGain(i) = CpyCase.sngCAGain(i)
        Next

        For i = 0 To 2

            intGainsOn(i) = CpyCase.intGainsOn(i)
            intGainsOff(i) = CpyCase.intGainsOff(i)
            sngGainPower(i) = CpyCase.sngGainPower(i)
            intGain(i) = CpyCase.intGain(i)

        Next

        sngMetabolism = CpyCase.sngMetabolism
        sngPcgRad = CpyCase.sngPcgRad

        sngInfiltration = CpyCase.sngInfiltration
        sngFreshAir = CpyCase.sngFreshAir
        sngMaxVentRate = CpyCase.sngMaxVentRate
        intVentOn = CpyCase.intVentOn
        intVentOff = CpyCase.intVentOff

        For i = 0 To 1

            Rsi_in(i) = CpyCase.Rsi_in(i)
            Rso_in(i) = CpyCase.Rso_in(i)

        Next

        intTurbClass = CpyCase.intTurbClass

        For i = 0 To intNumb_Surfaces - 1

            sngWindowArea(i) = CpyCase.sngWindowArea(i)
            sngWindowLength(i) = CpyCase.sngWindowLength(i)
            sngWindowHeight(i) = CpyCase.sngWindowHeight(i)
            intWindowMult(i) = CpyCase.intWindowMult(i)

            sngSFGlass(i) = CpyCase.sngSFGlass(i)
            sngSFDelGl(i) = CpyCase.sngSFDelGl(i)

        Next

        For i = 0 To intNumb_Surfaces - 1
            intGLASS_NLAY(i) = CpyCase.intGLASS_NLAY(i)
        Next

        For i = 0 To 9

            For j = 0 To 14

                For k = 0 To intNumb_Surfaces - 1
                    sngPDA_ELEDAT(i, j, k) = CpyCase.sngPDA_ELEDAT(i, j, k)
                Next

            Next

        Next

        For i = 0 To 9

            For j = 0 To 9

                For k = 0 To 19
                    sngPDA_SHD(i, j, k) = CpyCase.sngPDA_SHD(i, j, k)
                Next

            Next

        Next

        ' Each source set is appended after any sets this case already holds, and those sets stay
        ' in place. AddCustomCliDat marks the copy editable, and the next line replaces that flag
        ' with the source's own.
        For j = 0 To CpyCase.NumOfCliDats() - 1
            Index = AddCustomCliDat(CpyCase.CliDat(0, j).Name) - 1
            CliDatArray(0, Index).Editable = CpyCase.CliDat(0, j).Editable
            CliDatArray(0, Index).Altitude = CpyCase.CliDat(0, j).Altitude
            CliDatArray(0, Index).GroundTemp = CpyCase.CliDat(0, j).GroundTemp
            CliDatArray(0, Index).warmGroundTemp = CpyCase.CliDat(0, j).warmGroundTemp
            CliDatArray(0, Index).Latitude = CpyCase.CliDat(0, j).Latitude
            ' Monthly values are copied for all 12 months, while the site values above are copied
            ' from month 0 only.
            For i = 0 To 11
                CliDatArray(i, Index).MinDryBulb = CpyCase.CliDat(i, j).MinDryBulb
                CliDatArray(i, Index).TimeMinDryBulb = CpyCase.CliDat(i, j).TimeMinDryBulb
                CliDatArray(i, Index).MaxDryBulb = CpyCase.CliDat(i, j).MaxDryBulb
                CliDatArray(i, Index).TimeMaxDryBulb = CpyCase.CliDat(i, j).TimeMaxDryBulb
                CliDatArray(i, Index).warmMinDryBulb = CpyCase.CliDat(i, j).warmMinDryBulb
                CliDatArray(i, Index).warmTimeMinDryBulb = CpyCase.CliDat(i, j).warmTimeMinDryBulb
                CliDatArray(i, Index).warmMaxDryBulb = CpyCase.CliDat(i, j).warmMaxDryBulb
                CliDatArray(i, Index).warmTimeMaxDryBulb = CpyCase.CliDat(i, j).warmTimeMaxDryBulb
                CliDatArray(i, Index).DirectSolarFactor = CpyCase.CliDat(i, j).DirectSolarFactor
                CliDatArray(i, Index).DiffuseSolarFactor = CpyCase.CliDat(i, j).DiffuseSolarFactor
                CliDatArray(i, Index).Cloudiness = CpyCase.CliDat(i, j).Cloudiness
            Next
        Next

        IsCustomClimateData = CpyCase.IsCustomClimateData
        ClimateDataIndex = CpyCase.ClimateDataIndex
        Month = CpyCase.Month

        'load the constructions
        For i = 0 To CpyCase.Constructions.Count - intNoDefaultConstructions - 1
            ' Each pass grows the array by one slot and writes the copy at
            ' intNoDefaultConstructions + i. That is the new slot only when this case starts with
            ' exactly the default constructions, as it does after New.
            ReDim Preserve Constructions(Constructions.Count)
            Constructions(intNoDefaultConstructions + i) = New ElementData
            ' The new ElementData takes a copy of every field, so the two cases share no
            ' construction and an edit in one leaves the other as it was.
            With Constructions(intNoDefaultConstructions + i)
                .CopyFrom(CpyCase.Constructions(intNoDefaultConstructions + i))
            End With
        Next

    End Sub

    ''' <summary>
    ''' Two 24-entry Double arrays; New does not set them and CopyFrom does not copy them.
    ''' </summary>
    Public myTAIRSSWout(23) As Double
    Public myTEXTout(23) As Double

#End Region

#Region "Environment details"

    Private OuterSkinData As New ConstructionElementData

#End Region

#End Region

    ''' <summary>
    ''' Each value with a module-level default takes that default, most others take -999 or 0, and
    ''' the built-in constructions are created before any case data is read.
    ''' </summary>
    Sub New()

        Dim j As Integer
        Dim i As Integer
        Dim K As Integer
        Dim q As Integer

        'set defaults

        intNumb_Surfaces = 6

        intTurbClass = intDefaultTurbClass

        sngPcgRad = sngDefaultPcgRad

        Rso_in(0) = sngDefaultRso_in(0)
        Rso_in(1) = sngDefaultRso_in(1)

        Rsi_in(0) = sngDefaultRsi_in(0)
        Rsi_in(1) = sngDefaultRsi_in(1)

        'default calculation mode
        '1 = air change per hour
        '2 = air mass flow rate
        sngCalcMode = 2

        ' -999 is the value this class stores for entries with no value yet; SetPressureCoeffDiff
        ' stores the same value for empty input.
        PDALength = -999
        PDADepth = -999
        PDAHeight = -999

        Altitude = -999
        GroundTemp = -999
        GroundReflectance = sngDefaultGroundReflectance
        Latitude = -999

        sngIAMWARM = 0
        sngClimateChange = 0

        For j = 0 To intNumb_Surfaces - 1

            NLAY_in(j) = 0

            sngSWAbsorb(j) = 0

            PDAOrientation(j) = -999

            sngAWall(j) = 0
            sngIAMEXT(j) = 0

            For i = 0 To 23
                sngThickness(j, i) = -999
                intWallMaterialID(j, i) = -999
            Next

            intGlazingType(j) = -999
            sngGlazingUValue(j) = -999
            snggValue(j) = -999

            sngUValue(j) = -999
            sngYValue(j) = -999
            sngLagY(j) = -999
            sngDFact(j) = -999
            sngLagDFact(j) = -999
            sngSF(j) = -999
            sngSFLag(j) = -999
            sngArealHeatCap(j) = -999
            sngKVAL(j) = -999

            intBlindType(j) = -999
            sngIAMEXTBlind(j) = 0
            sngBlindAngle(j) = -999
            sngBlindWidth(j) = -999
            sngBlindSpacing(j) = -999

            intSurfaceConstruction(j) = -999

        Next

        sngBlindLevel = -999
        ' intBlindLevel, intVent and intGain start at -1 rather than -999.
        intBlindLevel = -1
        sngPlantSetPoint = -999
        intPlantOn = -999
        intPlantOff = -999
        sngPlantPcgRad = -999

        ' Builds the default constructions from module-level tables indexed by construction, then
        ' layer. Indexes 0 and 1 of each ElementData both get the layer count. Each layer's
        ' thickness is written to all four combinations of the second and third Thickness indexes.
        ReDim Preserve Constructions(intNoDefaultConstructions - 1)
        For i = 0 To intNoDefaultConstructions - 1
            Constructions(i) = New ElementData

            Constructions(i).Name = strDefaultConstructionNames(i)
            Constructions(i)(0) = intDefaultNumLayers(i)
            Constructions(i)(1) = intDefaultNumLayers(i)
            For j = 0 To intDefaultNumLayers(i) - 1
                Constructions(i).ConstrElemID(j) = intDefaultMaterialID(i, j)
                Constructions(i).Thickness(j, 0, 0) = sngDefaultThickness(i, j)
                Constructions(i).Thickness(j, 1, 0) = sngDefaultThickness(i, j)
                Constructions(i).Thickness(j, 0, 1) = sngDefaultThickness(i, j)
                Constructions(i).Thickness(j, 1, 1) = sngDefaultThickness(i, j)
            Next j
        Next

        'set the gains default
        For i = 0 To 23

            sngTAO(i) = -999

            sngVentRate(i) = -999
            sngCAGain(i) = -999

        Next

        'tightness
        intTightness = 3


        intVentOn = 0
        intVentOff = 24

        sngInfiltration = 0
        intVent = -1

        sngMaxVentRate = -999
        sngFreshAir = sngDefaultFreshAir

        For i = 0 To 2

            intGain(i) = -1
            intGainsOn(i) = -999
            intGainsOff(i) = -999
            sngGainPower(i) = -999

        Next

        sngMetabolism = sngDefaultMetabolism

        For j = 0 To intNumb_Surfaces - 1
            sngWindowArea(j) = 0
            sngWindowLength(j) = 0
            sngWindowHeight(j) = 0
            ' The window multiplier and glass layer count start at 1, while window sizes and solar
            ' factors start at 0.
            intWindowMult(j) = 1
            sngSFGlass(j) = 0
            sngSFDelGl(j) = 0
        Next

        For j = 0 To intNumb_Surfaces - 1
            intGLASS_NLAY(j) = 1
        Next

        For q = 0 To 9

            For i = 0 To 14

                For K = 0 To intNumb_Surfaces - 1
                    sngPDA_ELEDAT(q, i, K) = 0
                Next

            Next

        Next

        'initialise shading options
        For q = 0 To 9

            For i = 0 To 9

                For K = 0 To 19

                    'set 100% shading for total unshaded option
                    If q = 6 Then
                        sngPDA_SHD(q, i, K) = 100
                    Else         'all other options set to 0%
                        sngPDA_SHD(q, i, K) = 0
                    End If

                Next

            Next

        Next

    End Sub
    ''' <summary>
    ''' Reads each Case element under the file's root through ReadCase, and always targets
    ''' Cases(DefaultCaseid) rather than this instance.
    ''' </summary>
    Sub DefaultCase(ByVal DefaultCaseid As Integer)
        Dim NodeList As XmlNodeList
        Dim Parentnode As XmlNode
        Dim xDoc As XmlDocument
        Dim Node As XmlNode
        xDoc = New XmlDocument
        ' Setting XmlResolver to Nothing stops Load from fetching external DTDs or entities that
        ' the file refers to.
        xDoc.XmlResolver = Nothing
        ' The path is relative to the application folder, not the current working directory. A
        ' missing or malformed file leaves xDoc as Nothing, which the message below reports.
        Try
            xDoc.Load(System.AppDomain.CurrentDomain.BaseDirectory & "Databases\Default_Case.xml")
        Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is XmlException
            xDoc = Nothing
        End Try
        If xDoc Is Nothing Then
            MsgBox("Error - incorrect file name", MsgBoxStyle.Critical, "File Open Error")
            Exit Sub
        End If
        Parentnode = xDoc.DocumentElement
        ' SelectNodes("Case") matches direct children of the root only; if there are several, each
        ' is read into the same target in document order.
        NodeList = Parentnode.SelectNodes("Case")
        For Each Node In NodeList
            ReadCase(xDoc, Node, Cases(DefaultCaseid))
        Next

    End Sub
    Public GeneralDetailsEntered As Boolean
    Public EnvironDetailsEntered As Boolean
    Public ConstrFacadeEntered As Boolean
    Public ConstrElemEntered As Boolean

End Class
