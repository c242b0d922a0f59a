' Holds the program's shared state and drawing helpers: single form instances, default design
' values kept in parallel arrays, the case list, the loaded climate and materials databases, and
' routines that draw lines, bars, text and markers on WPF canvases. ResetData empties the case,
' element and run lists and builds a new ProjectData. It loads the climate and materials databases
' only when none are loaded yet. Plot routines pass each pair of points through drawsafeline,
' which clips the segment to the plot rectangle before handing it to drawline or drawbar. AddCase
' and RemoveCase keep Cases and frmCases the same length as NumOfCases, shifting entries so that
' each case's index and its form's Caseid agree.
Option Explicit On

Imports System.Windows
Imports System.Windows.Shapes
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Input
Imports System.Xml

Module modGlobals
    ''' <summary>
    ''' Each form and the project object are created once, when the module is first used, and every
    ''' caller shares them; ResetData replaces MyProject but keeps these same form instances.
    ''' </summary>
    Public MyProject As New ProjectData
    Public myfrmProject As New frmProjectUC
    Public myfrmCaseManager As New frmCaseManagerUC
    Public myfrmNewCase As New frmNewCaseUC
    Public myfrmMDI As New Window1
    Public myfrmCompare As New compareResultsUC
    Public myfrmMatDB As New frmMatDB
    Public myfrmAboutWindow As New frmAboutWindow

    ''' <summary>
    ''' These are GDI pens of width 2, separate from the WPF Color values below, which are what the
    ''' canvas routines in this module draw with.
    ''' </summary>
    Public blackpen As New System.Drawing.Pen(System.Drawing.Color.Black, 2)
    Public bluepen As New System.Drawing.Pen(System.Drawing.Color.Blue, 2)
    Public extColor As Color = Color.FromRgb(170, 170, 170)
    Public inColor As Color = Color.FromRgb(0, 0, 0)

    'marks a value that has not been entered
    Public Const NoValueI As Integer = -999

    ''' <summary>
    ''' Colours here are packed integers rather than WPF Color values; each element kind has a base
    ''' colour and a matching highlight colour.
    ''' </summary>
    Public Const MODULE_COLOR_HIGHLIGHT As Integer = &HF5F5F5
    Public Const OPAQUE_ELEMENT_COLOR As Integer = &H64B446
    Public Const OPAQUE_ELEMENT_COLOR_HIGHLIGHT As Integer = &HC8E6B4
    Public Const TRANSPARENT_ELEMENT_COLOR As Integer = &HFA9891
    Public Const TRANSPARENT_ELEMENT_COLOR_HIGHLIGHT As Integer = &HFADBDC

    'climate parameters
    Public Const EXT_HTC_SHELTERED As Double = 12.5
    Public Const EXT_HTC_NORMAL As Double = 16.7
    Public Const EXT_HTC_EXPOSED As Double = 33.3

    'internal conditions
    Public sngDefaultRsi_in() As Single = New Single(1) {0.12, 0.12}
    ''' <summary>
    ''' Both arrays have two entries, and each entry starts with the same default as its partner.
    ''' </summary>
    Public sngDefaultRso_in() As Single = New Single(1) {0.74 / 10, 0.74 / 10}

    'window vents and plant
    Public Const intPlantTypes As Integer = 3
    ''' <summary>
    ''' Each default array is sized from its count constant, and VB rejects an initializer whose
    ''' element count does not match, so a count and its array cannot drift apart unnoticed.
    ''' </summary>
    Public sngDefaultPlantPcgRad() As Single = New Single(intPlantTypes - 1) {50.0, 75.0, 10.0}
    Public Const intInfiltrationTypes As Integer = 3
    Public sngDefaultInfiltration() As Single = New Single(intInfiltrationTypes - 1) {3.0, 7.0, 20.0}
    Public Const intVentTypes As Integer = 3
    Public sngDefaultVent() As Single = New Single(intVentTypes - 1) {10.0, 5.0, 1.0}
    ''' <summary>
    ''' The constant-ventilation defaults start equal to the ordinary ventilation defaults, but they
    ''' are a separate array, so either can be changed without affecting the other.
    ''' </summary>
    Public sngDefaultConstVent() As Single = New Single(intVentTypes - 1) {10.0, 5.0, 1.0}

    'gains
    Public Const intGainCategories As Integer = 3
    Public Const intGainTypes As Integer = 3
    ''' <summary>
    ''' Indexed (category, type): each row holds the three type values for one gain category.
    ''' </summary>
    Public sngDefaultGain(,) As Single = New Single(intGainCategories - 1, intGainTypes - 1) {{40.0, 15.0, 5.0}, _
                                                                                              {25.0, 10.0, 6.0}, _
                                                                                              {6.0, 10.0, 16.0}}

    'blinds
    Public Const intBlindLevelTypes As Integer = 3
    Public sngDefaultBlindLevel() As Single = New Single(intBlindLevelTypes - 1) {-1, 0.0, 9999.0}

    'other parameters
    Public Const sngDefaultMetabolism As Single = 70.0
    Public Const sngDefaultGroundReflectance As Single = 0.2
    Public Const intDefaultTurbClass As Integer = 2
    Public Const sngDefaultPcgRad As Single = 50.0
    Public Const sngDefaultFreshAir As Single = 12.0

    'constructions
    Public intNoDefaultConstructions As Integer = 15
    ''' <summary>
    ''' Default constructions are described by four tables that share one construction index: this
    ''' name list, intDefaultNumLayers, intDefaultMaterialID and sngDefaultThickness.
    ''' intNoDefaultConstructions is set to their common length of 15.
    ''' </summary>
    Public strDefaultConstructionNames() As String = New String(14) {"Default Solid brick wall", _
                                                                     "Default Party wall (internal)", _
                                                                     "Timber frame wall", _
                                                                     "Masonry cavity wall (aircrete block)", _
                                                                     "Masonry cavity wall (dense aggregate block)", _
                                                                     "Insulating concrete formwork (ICF) wall", _
                                                                     "Solid masonry wall (thin joint aircrete blocks)", _
                                                                     "Solid masonry wall (lightweight aggregate blocks)", _
                                                                     "Concrete sandwich panel", _
                                                                     "Structural insulated panel (SIP)", _
                                                                     "Solid ground floor", _
                                                                     "Exposed concrete ceiling (soffit)", _
                                                                     "Plasterboard ceiling", _
                                                                     "Timber ground floor", _
                                                                     "Steel composite cladding panel"}

    ''' <summary>
    ''' Layer count for each construction. It equals the number of leading real entries in the
    ''' matching material-ID row, before the -999 fillers begin. For example, the first row is 2:
    ''' plaster, then exposed brick.
    ''' </summary>
    Public intDefaultNumLayers() As Integer = New Integer() {2, 3, 5, 5, 5, 6, 5, 4, 3, 6, 4, 1, 1, 4, 3}

    'material IDs
    'key to material IDs
    'concrete blocks
    Public Const intAircrete460 As Integer = 0
    ''' <summary>
    ''' The IDs are not contiguous. The tables below refer to materials only through these names, so
    ''' a renumbering here carries through to them.
    ''' </summary>
    Public Const intAircrete600 As Integer = 1
    Public Const intConcrete As Integer = 2
    Public Const intConcreteLightAgg As Integer = 3
    Public Const intConcreteInSitu As Integer = 8

    'floor and generic
    Public Const intCarpet As Integer = 10
    Public Const intTiles As Integer = 11
    Public Const intScreed As Integer = 13

    'insulation
    Public Const intExpPolystyrene As Integer = 19
    Public Const intExtPolystyrene As Integer = 21
    Public Const intMineralWool As Integer = 26
    Public Const intPhenolic As Integer = 27
    Public Const intPIRBoard As Integer = 28

    'bricks
    Public Const intBrickExp As Integer = 30
    Public Const intBrickProt As Integer = 31

    'metal
    Public Const intStructuralSteel As Integer = 37

    'boards and structure
    Public Const intTimberStud As Integer = 45

    'render and plaster
    Public Const intExtRender As Integer = 46
    Public Const intPlaster As Integer = 47
    Public Const intPlasterLight As Integer = 48
    Public Const intPlasterboard As Integer = 49
    Public Const intChipboard As Integer = 50
    Public Const intPlywood As Integer = 53

    'cavities
    Public Const intCavityUnlined As Integer = 55
    Public Const intCavityFoil As Integer = 56

    ''' <summary>
    ''' Rows follow the construction order of strDefaultConstructionNames, and columns are layers,
    ''' up to six. Unused layer slots hold -999, the same value as NoValueI, so a reader should take
    ''' only the first intDefaultNumLayers entries of each row.
    ''' </summary>
    Public intDefaultMaterialID(,) As Integer = New Integer(14, 5) {{intPlaster, intBrickExp, -999, -999, -999, -999}, _
                                                                    {intPlaster, intBrickProt, intPlaster, -999, -999, -999}, _
                                                                    {intPlasterboard, intTimberStud, intPlywood, intCavityUnlined, intBrickExp, -999}, _
                                                                    {intPlasterLight, intAircrete600, intPIRBoard, intCavityFoil, intBrickExp, -999}, _
                                                                    {intPlaster, intConcrete, intPhenolic, intCavityFoil, intBrickExp, -999}, _
                                                                    {intPlasterboard, intCavityUnlined, intExpPolystyrene, intConcreteInSitu, intExpPolystyrene, intBrickExp}, _
                                                                    {intPlasterboard, intCavityUnlined, intAircrete460, intExtPolystyrene, intExtRender, -999}, _
                                                                    {intPlasterLight, intConcreteLightAgg, intExtPolystyrene, intExtRender, -999, -999}, _
                                                                    {intConcreteInSitu, intPhenolic, intConcreteInSitu, -999, -999, -999}, _
                                                                    {intPlasterboard, intCavityUnlined, intPlywood, intExpPolystyrene, intPlywood, intExtRender}, _
                                                                    {intTiles, intScreed, intExpPolystyrene, intConcreteInSitu, -999, -999}, _
                                                                    {intConcreteInSitu, -999, -999, -999, -999, -999}, _
                                                                    {intPlasterboard, -999, -999, -999, -999, -999}, _
                                                                    {intCarpet, intChipboard, intTimberStud, intCavityUnlined, -999, -999}, _
                                                                    {intStructuralSteel, intPhenolic, intStructuralSteel, -999, -999, -999}}

    ''' <summary>
    ''' Same shape and layout as intDefaultMaterialID: entry (c, l) is the thickness of the layer
    ''' whose material is intDefaultMaterialID(c, l), and -999 marks the same unused slots. For
    ''' example, construction 14 is steel 0.8, phenolic 100, steel 0.8.
    ''' </summary>
    Public sngDefaultThickness(,) As Single = New Single(14, 5) {{13, 220, -999, -999, -999, -999}, _
                                                                 {13, 215, 13, -999, -999, -999}, _
                                                                 {13, 140, 9, 50, 102, -999}, _
                                                                 {13, 100, 50, 50, 102, -999}, _
                                                                 {13, 100, 75.0, 50, 102, -999}, _
                                                                 {13, 15, 50, 150.0, 100.0, 25.0}, _
                                                                 {13, 15, 215, 50, 8, -999}, _
                                                                 {13, 215, 125, 8, -999, -999}, _
                                                                 {125, 70, 70, -999, -999, -999}, _
                                                                 {13, 15, 11, 125, 11, 8}, _
                                                                 {8, 65, 175, 200, -999, -999}, _
                                                                 {150, -999, -999, -999, -999, -999}, _
                                                                 {13, -999, -999, -999, -999, -999}, _
                                                                 {10, 18, 140, 400, -999, -999}, _
                                                                 {0.8, 100, 0.8, -999, -999, -999}}

    Public sngCondGround As Single = 1.4

    ''' <summary>
    ''' These are relative paths, so they resolve against the process's current directory when the
    ''' files are opened.
    ''' </summary>
    Public Const strDefaultFileName As String = "Databases\Default_Case.xml"
    Public Const MAT_DB_FILENAME As String = "Databases\FORTRANPDAmaterials.xml"
    Public Const CLI_DB_FILENAME As String = "Databases\FORTRANclimate.xml"
    Public Const strHelpFile As String = "Help_Files\PDAHelp.chm"

    ''' <summary>
    ''' ResetData builds these from SaveCSVFileName; for a fresh project they become
    ''' PDA_NewFile_COOL.CSV and PDA_NewFile_TEMP.CSV.
    ''' </summary>
    Public strCSVFileNameCOOL As String
    Public strCSVFileNameTEMP As String
    Public strCurrSsheetDir As String

    'special case turned on/off
    Public Const bolUseConstVent As Boolean = True

    'global constants
    Public Const strVersion As String = "1.1"

    'blinds
    Public Const BLIND_NONE As Integer = 0
    Public Const BLIND_ROLLER As Integer = 1
    Public Const BLIND_SLATTED As Integer = 2
    Public Const BLIND_SLAT_HORIZONTAL As Integer = 0
    Public Const BLIND_SLAT_VERTICAL As Integer = 1

    'Windows API calls
    Private Declare Function GetMenu Lib "user32" (ByVal hWnd As Long) As Long

    'store all cases
    Public frmCases() As frmCaseUC
    ''' <summary>
    ''' Cases and frmCases are parallel arrays: entry i of each belongs to the same case. Both hold
    ''' NumOfCases entries, or are Nothing when there are no cases. AddCase, RemoveCase and
    ''' ResetData keep this rule.
    ''' </summary>
    Public Cases() As CaseData
    Public NumOfCases As Integer
    Public SaveFileName As String
    Public SaveCSVFileName As String
    Public NumOfMaterialFiles As Integer
    Public MaterialFile As New MaterialsFile
    ''' <summary>
    ''' ResetData clears ElemDats and NumOfElemDats together.
    ''' </summary>
    Public ElemDats() As ConstructionElementData
    Public NumOfModules_Public As Integer
    Public NumOfElemDats As Integer
    ''' <summary>
    ''' Declared without a type, so it holds an Object.
    ''' </summary>
    Public DefaultElemID

    'climate databases
    Public CliDatDB(,) As ClimateData
    ''' <summary>
    ''' CliDatDB is indexed (month, location) and filled by LoadCliDatDB. NumOfDBCliDats is the
    ''' location count, and ResetData treats zero as "not loaded yet".
    ''' </summary>
    Public NumOfDBCliDats As Integer

    Public Runs() As RunData
    Public NumOfRuns As Integer
    Public RunID As Integer

    'element form
    Public FrmElementShow As Boolean

    'material database form
    Public FrmMatDBShow As Boolean

    'UC datagrids
    Public dGridGlasses() As GlassData
    ''' <summary>
    ''' LoadMaterialsDB fills this array with copies of the loaded fabrics for the data grid.
    ''' </summary>
    Public dGridFabrics() As FabricData

    'Subroutine to reset all data
    Public Sub ResetData()

        ' The canvas is cleared and the case list refreshed before the data is dropped. The list
        ' is refreshed again near the end, once Cases is Nothing, so it shows the emptied state.
        myfrmMDI.Canvas3.Children.Clear()
        myfrmCaseManager.RefreshList()

        Cases = Nothing
        frmCases = Nothing
        NumOfCases = 0

        ElemDats = Nothing
        NumOfElemDats = 0

        ' The new ProjectData supplies the database file names used just below, so it must be
        ' created before the loads.
        MyProject = New ProjectData

        ' Each database is loaded only while nothing of its kind is in memory. Later resets keep
        ' the data already loaded, even if the new project names other files.
        If NumOfDBCliDats = 0 Then
            LoadCliDatDB(MyProject.ClimateDBFilename)
        End If

        If MaterialFile.NumOfGlasses = 0 Then
            LoadMaterialsDB(MyProject.MaterialsDBFilename)
            ' NumOfMaterialFiles is set to 1 only when the load happens here.
            NumOfMaterialFiles = 1
        End If

        Runs = Nothing
        NumOfRuns = 0

        SaveFileName = ""
        ' Each new project starts unsaved, with a default CSV base name that the two result file
        ' names below are derived from.
        SaveCSVFileName = "PDA_NewFile"
        strCSVFileNameCOOL = SaveCSVFileName & "_COOL.CSV"
        strCSVFileNameTEMP = SaveCSVFileName & "_TEMP.CSV"

        myfrmCaseManager.RefreshList()

        ' Stored as text in the current culture's date format.
        MyProject.CreatedDate = Convert.ToString(Now())

        FrmElementShow = False

    End Sub

    ''' <summary>
    ''' A lineorbar value of 0 draws a plain line. Any other value, including the 2 that
    ''' drawsafeline passes, draws a bar. The optional axis position and plot range are used only
    ''' for bars.
    ''' </summary>
    Public Sub drawlineorbar(ByRef mycanvas As Canvas, ByVal x1 As Double, ByVal y1 As Double, _
                            ByVal x2 As Double, ByVal y2 As Double, ByVal mycolour As Color, _
                            ByVal linethk As Double, ByVal lineorbar As Integer, _
                            Optional ByVal axisposition As Double = 0, Optional ByVal plot_x_start As Double = 0, _
                            Optional ByVal plot_x_end As Double = 0)

        If lineorbar = 0 Then
            drawline(mycanvas, x1, y1, x2, y2, mycolour, linethk)
        Else
            drawbar(mycanvas, x1, y1, x2, y2, mycolour, linethk, axisposition, plot_x_start, plot_x_end)
        End If
    End Sub

    ''' <summary>
    ''' Each call adds a new Line with its own brush and removes nothing, so repeated drawing piles
    ''' up shapes until the canvas children are cleared.
    ''' </summary>
    Public Sub drawline(ByRef mycanvas As Canvas, ByVal x1 As Double, ByVal y1 As Double, _
                 ByVal x2 As Double, ByVal y2 As Double, ByVal mycolour As Color, _
                 ByVal linethk As Double)

        Dim myline As New Line
        With myline
            .X1 = x1
            .Y1 = y1
            .X2 = x2
            .Y2 = y2
            .Stroke = New SolidColorBrush(mycolour)
            .StrokeThickness = linethk
        End With
        mycanvas.Children.Add(myline)
    End Sub

    ''' <summary>
    ''' Draws one interval-wide bar of a chart divided into 24 equal intervals: a black segment
    ''' along the axis line and a filled rectangle from the axis to y2. The bar is placed by x1 and
    ''' y2, and its width is always one twenty-fourth of the plot width.
    ''' </summary>
    Public Sub drawbar(ByRef mycanvas As Canvas, ByVal x1 As Double, ByVal y1 As Double, _
                 ByVal x2 As Double, ByVal y2 As Double, ByVal mycolour As Color, _
                 ByVal linethk As Double, ByVal axisposition As Double, _
                 ByVal plot_x_start As Double, ByVal plot_x_end As Double)

        Dim myrectangle As New Rectangle
        Dim myline As New Line
        Dim myBrush As New LinearGradientBrush

        myBrush.StartPoint = New Point(0, 0)
        myBrush.EndPoint = New Point(0, 1)

        'plot line
        With myline
            Dim plot_x_width As Double
            plot_x_width = (plot_x_end - plot_x_start)
            ' The small nudge lets an x1 that lands just below an interval boundary, through
            ' floating-point rounding, still floor into the intended interval.
            x1 = x1 + 0.001

            'generate line so it starts on an interval
            x1 = plot_x_start + Math.Floor((x1 - plot_x_start) / (plot_x_width / 24)) * plot_x_width / 24
            ' x1 has now been snapped down to the start of its interval. For example, start 100
            ' and end 580 give a width of 480 and intervals of 20; x1 = 135 becomes 135.001,
            ' Floor(35.001 / 20) = 1, so x1 = 120 and the axis segment runs from 120 to 140.
            .X1 = x1
            .Y1 = axisposition
            .X2 = x1 + plot_x_width / 24
            .Y2 = axisposition
            .Stroke = New SolidColorBrush(Colors.Black)
            .StrokeThickness = linethk
        End With
        mycanvas.Children.Add(myline)

        myBrush.Opacity = 0.7
        Canvas.SetLeft(myrectangle, x1)
        myrectangle.Width = (plot_x_end - plot_x_start) / 24
        ' Canvas y grows downward, so y2 greater than the axis means a value below the axis. The
        ' rectangle then starts at the axis and is blue; otherwise it starts at y2 and is red.
        ' Both gradient stops share one colour, so the fill is flat, at 0.7 opacity.
        If y2 > axisposition Then
            Canvas.SetTop(myrectangle, axisposition)
            myBrush.GradientStops.Add(New Media.GradientStop(Colors.Blue, 0))
            myBrush.GradientStops.Add(New Media.GradientStop(Colors.Blue, 1))
        Else
            Canvas.SetTop(myrectangle, y2)
            myBrush.GradientStops.Add(New Media.GradientStop(Colors.Red, 0))
            myBrush.GradientStops.Add(New Media.GradientStop(Colors.Red, 1))
        End If
        ' For example, an axis at 200 and y2 at 150 give a red bar with its top at 150 and a
        ' height of 50.
        myrectangle.Height = Math.Abs(y2 - axisposition)
        myrectangle.Stroke = New SolidColorBrush(Colors.Black)
        myrectangle.Fill = myBrush
        mycanvas.Children.Add(myrectangle)
    End Sub

    ''' <summary>
    ''' Clips a segment to the plot box w0..w1 by h0..h1 before drawing it. If both ends lie in the
    ''' box, edges included, the segment is drawn unchanged. Otherwise the segment is walked in
    ''' steps of one unit. The part drawn runs from the first step lying strictly inside the box to
    ''' the first step that leaves it again; only that first inside stretch is kept.
    ''' </summary>
    Public Sub drawsafeline(ByRef mycanvas As Canvas, ByVal x1 As Double, ByVal y1 As Double, _
                            ByVal x2 As Double, ByVal y2 As Double, ByVal mycolour As Color, _
                            ByVal linethk As Double, ByVal h0 As Integer, ByVal w0 As Integer, _
                            ByVal h1 As Integer, ByVal w1 As Integer, ByVal lineorbar As Integer, _
                            Optional ByVal axisposition As Double = 0)

        Dim i As Double
        Dim start_new_line As Boolean
        Dim end_line As Boolean
        Dim begin_point As Point
        Dim end_point As Point
        Dim ax1 As Double, ax2 As Double, ay1 As Double, ay2 As Double

        'if is in graph area, then plot
        If (x1 < w0) Or (x1 > w1) Or (x2 < w0) Or (x2 > w1) Or (y1 < h0) Or (y1 > h1) Or _
                (y2 < h0) Or (y2 > h1) Then

            'define a line on a grid
            Dim vec As New System.Windows.Vector(x2 - x1, y2 - y1)

            'define the grid - to be changed if different plotting interval
            Dim linestep As Double
            ' Because numsteps drops the fractional part of the length, up to one unit at the far
            ' end of the segment is never tested.
            Dim numsteps As Double
            Dim unitvector As New System.Windows.Vector
            unitvector = vec
            unitvector.Normalize()
            linestep = 1
            unitvector = unitvector * linestep

            'define number of steps to use as counter
            numsteps = Math.Floor(vec.Length / linestep)

            'loop through steps
            For i = 0 To numsteps - 1

                'get end points
                ax1 = x1 + i * unitvector.X
                ' For example, from (50, 10) to (50, 110) with h0 20 and h1 100, there are 100
                ' steps. Step 11 (y 21 to 22) is the first strictly inside, so it sets the start.
                ' Step 99 (y 99 to 100) fails the strict h1 test, so the part drawn runs from (50,
                ' 21) to (50, 99).
                ay1 = y1 + i * unitvector.Y
                ax2 = x1 + (i + 1) * unitvector.X
                ay2 = y1 + (i + 1) * unitvector.Y

                'if two points are in the window then save the starting point

                If (ax1 > w0) And (ax1 < w1) And (ax2 > w0) And (ax2 < w1) And (ay1 > h0) And _
                   (ay1 < h1) And (ay2 > h0) And (ay2 < h1) Then

                    ' Only the first inside step records a start point; later inside steps leave
                    ' it unchanged.
                    If Not (start_new_line) Then
                        start_new_line = True
                        begin_point = New Point(ax1, ay1)
                    End If
                Else
                    'i.e one or both of the points have gone outside the window

                    'we want to draw a line if the start point was defined
                    If start_new_line = True Then
                        end_line = True
                        end_point = New Point(ax1, ay1)

                        'leave the loop
                        Exit For
                    End If
                End If

            Next i

            If start_new_line = False Then
                'both points are above the window so leave alone
                'or if doing bar chart, draw lines across
                If lineorbar = 1 Then
                    ' No step was inside the box. A line chart draws nothing in this case, but a
                    ' bar chart still draws a bar clamped at h1 or h0, chosen by which side of the
                    ' axis y2 lies on. The 2 passed makes drawlineorbar take its bar branch.
                    If y2 > axisposition Then
                        drawlineorbar(mycanvas, x1, y1, x2, h1, mycolour, linethk, 2, axisposition, w0, w1)
                    Else
                        drawlineorbar(mycanvas, x1, y1, x2, h0, mycolour, linethk, 2, axisposition, w0, w1)
                    End If
                End If
            Else
                If end_line = False Then
                    ' The walk never left the box after entering it, so the segment is drawn to
                    ' its true end point.
                    end_point = New Point(x2, y2)
                End If
                drawlineorbar(mycanvas, begin_point.X, begin_point.Y, end_point.X, end_point.Y, mycolour, linethk, lineorbar, axisposition, w0, w1)
            End If
        Else
            drawlineorbar(mycanvas, x1, y1, x2, y2, mycolour, linethk, lineorbar, axisposition, w0, w1)
        End If

    End Sub


    ''' <summary>
    ''' When myalignment is 2, the text is right-aligned and placed with Canvas.SetRight, so x1 is
    ''' then a distance from the canvas's right edge. Any other value puts the text's left edge at
    ''' x1.
    ''' </summary>
    Public Sub addsometext(ByRef mycanvas As Canvas, ByVal s As String, ByVal x1 As Double, _
                           ByVal y1 As Double, ByVal mycolour As Color, _
                           Optional ByVal myalignment As Integer = 0)

        Dim myXcheck As New TextBlock
        myXcheck.FontWeight = FontWeights.Normal
        myXcheck.Text = s
        myXcheck.Foreground = New SolidColorBrush(mycolour)

        If myalignment = 2 Then
            'align right
            myXcheck.TextAlignment = TextAlignment.Right
            Canvas.SetRight(myXcheck, x1)
        Else
            'align left
            myXcheck.TextAlignment = TextAlignment.Left
            Canvas.SetLeft(myXcheck, x1)
        End If

        Canvas.SetTop(myXcheck, y1)
        mycanvas.Children.Add(myXcheck)

    End Sub

    ''' <summary>
    ''' RotateTransform takes degrees. With the TextBlock's default render origin, it turns the text
    ''' about its top-left corner at (x1, y1). As a render transform, it leaves the block's layout
    ''' space unrotated.
    ''' </summary>
    Public Sub addTextRotated(ByRef mycanvas As Canvas, ByVal s As String, ByVal x1 As Double, _
                          ByVal y1 As Double, ByVal mycolour As Color, ByVal angle1 As Double)
        Dim myxcheck As New TextBlock
        Dim t As Transform

        myxcheck.FontWeight = FontWeights.Normal
        myxcheck.Text = s
        myxcheck.Foreground = New SolidColorBrush(mycolour)

        t = New RotateTransform(angle1)
        Canvas.SetLeft(myxcheck, x1)
        Canvas.SetTop(myxcheck, y1)
        myxcheck.RenderTransform = t

        mycanvas.Children.Add(myxcheck)
    End Sub


    ''' <summary>
    ''' Joins each pair of consecutive points with a 2-unit line; a series with fewer than two
    ''' points draws nothing. No clipping is applied, unlike in plotDataNoOverflow.
    ''' </summary>
    Public Sub plotData(ByRef mycanvas As Canvas, ByVal data() As System.Drawing.PointF, _
                       ByVal mycolour As Color)

        Dim counter As Integer

        For counter = 1 To data.Count - 1
            drawline(mycanvas, data(counter - 1).X, data(counter - 1).Y, _
                      data(counter).X, data(counter).Y, mycolour, 2)
        Next counter
    End Sub

    ''' <summary>
    ''' Each consecutive pair goes through drawsafeline on its own, so a curve that leaves the box
    ''' and comes back is cut segment by segment.
    ''' </summary>
    Public Sub plotDataNoOverflow(ByRef mycanvas As Canvas, ByVal data() As System.Drawing.PointF, _
                        ByVal mycolour As Color, ByVal h0 As Integer, ByVal w0 As Integer, _
                        ByVal h1 As Integer, ByVal w1 As Integer, ByVal lineorbar As Integer, _
                        Optional ByVal axisposition As Double = 0)

        Dim counter As Integer

        For counter = 1 To data.Count - 1

            drawsafeline(mycanvas, data(counter - 1).X, data(counter - 1).Y, data(counter).X, _
                         data(counter).Y, mycolour, 2, h0, w0, h1, w1, lineorbar, axisposition)

        Next counter
    End Sub


    ''' <summary>
    ''' Grows both case arrays by one with ReDim Preserve, which also works when they are Nothing.
    ''' It then stores a new CaseData holding the name and creation time, and returns the new index.
    ''' The matching frmCases slot is left Nothing. For example, with two cases, the new one gets
    ''' index 2 and NumOfCases becomes 3.
    ''' </summary>
    Public Function AddCase(ByVal CaseName As String) As Integer

        'adds new entry to cases list
        Dim tmpCase As New CaseData

        NumOfCases += 1
        ReDim Preserve frmCases(NumOfCases - 1)
        ReDim Preserve Cases(NumOfCases - 1)

        'save case defaults
        tmpCase.CaseName = CaseName
        tmpCase.CaseDate = Convert.ToString(Now())

        Cases(NumOfCases - 1) = tmpCase
        Return NumOfCases - 1

    End Function

    ''' <summary>
    ''' Shifts every later entry down by one so the indices stay dense, sets each moved form's
    ''' Caseid to its new index, then trims the arrays. For example, removing case 1 of 4 moves case
    ''' 2 to 1 and case 3 to 2, and the arrays shrink to 3 entries. When the last case is removed,
    ''' both arrays become Nothing, the same empty state ResetData leaves.
    ''' </summary>
    Sub RemoveCase(ByVal Caseid As Integer)
        Dim counter As Integer

        myfrmMDI.Canvas3.Children.Clear()
        myfrmCaseManager.RefreshList()

        'remove case pointer
        For counter = Caseid To NumOfCases - 2
            frmCases(counter) = frmCases(counter + 1)
            ' A slot can still be Nothing, such as one added by AddCase whose form was never
            ' assigned, so the Caseid update is guarded.
            If frmCases(counter) IsNot Nothing Then
                frmCases(counter).Caseid = counter
            End If
            Cases(counter) = Cases(counter + 1)
        Next counter

        NumOfCases -= 1
        If NumOfCases > 0 Then
            ReDim Preserve frmCases(NumOfCases - 1)
            ReDim Preserve Cases(NumOfCases - 1)
        Else
            frmCases = Nothing
            Cases = Nothing
        End If

    End Sub

    ''' <summary>
    ''' LoadFile fills MaterialFile. Each fabric is then copied into a new FabricData, so
    ''' dGridFabrics holds its own entries for the data grid. The array is resized to the current
    ''' fabric count, which drops any surplus from an earlier load.
    ''' </summary>
    Sub LoadMaterialsDB(ByVal FileName As String)
        Dim MatID As Integer
        MaterialFile.LoadFile(FileName)

        'copy to access by datagrid
        ReDim Preserve dGridFabrics(MaterialFile.NumOfFabrics - 1)
        For MatID = 0 To MaterialFile.NumOfFabrics - 1
            dGridFabrics(MatID) = New FabricData
            dGridFabrics(MatID).CopyFromFabric(MaterialFile.Fabrics(MatID))
        Next MatID
    End Sub

    ''' <summary>
    ''' Reads every Location element under the root, then each location's month children, into
    ''' CliDatDB(month, location) in document order. Values are read by child position, not by
    ''' element name, so the XML must keep that order. Every month record also carries its
    ''' location's fields, so all records of one location repeat the same name and coordinates.
    ''' </summary>
    Sub LoadCliDatDB(ByVal FileName As String)
        Dim MonID As Integer
        Dim LocID As Integer
        Dim LocNode As XmlNode
        Dim LocationNodes As XmlNodeList
        Dim MonthNode As XmlNode
        Dim MonthNodes As XmlNodeList
        Dim CliDat As ClimateData

        Dim tmpDoc As New XmlDocument
        ' With no resolver set, the loader does not fetch any external DTD or entity the file
        ' refers to.
        tmpDoc.XmlResolver = Nothing
        tmpDoc.Load(FileName)
        If tmpDoc Is Nothing Then
            MsgBox("Error - Cannot Open Climate Database", MsgBoxStyle.Critical, "File Open Error")
            Exit Sub
        End If
        ' A document without the expected root element is rejected with a message box, and the
        ' existing table and count are left unchanged.
        If tmpDoc.SelectSingleNode("BEANSCLIMATE") Is Nothing Then
            MsgBox("Error - Cannot Open Climate Database", MsgBoxStyle.Critical, "File Open Error")
            Exit Sub
        End If

        LocationNodes = tmpDoc.SelectNodes("BEANSCLIMATE/Location")

        NumOfDBCliDats = LocationNodes.Count
        ' The first dimension is fixed at months 0 to 11, and the second has one column per
        ' location.
        ReDim CliDatDB(11, NumOfDBCliDats - 1)

        LocID = 0
        For Each LocNode In LocationNodes
            MonthNodes = LocNode.SelectNodes("month")
            MonID = 0
            For Each MonthNode In MonthNodes
                CliDat = New ClimateData
                'read locations
                CliDat.LocationID = CType(Convert.ToSingle(LocNode.Attributes.GetNamedItem("id").Value), Long)
                ' The id attribute is parsed as a Single and then converted to Long, so text such
                ' as 3.0 is accepted. Location children 0 to 5 supply the name, latitude,
                ' longitude, altitude and two ground temperatures.
                CliDat.Name = LocNode.ChildNodes.Item(0).InnerText
                CliDat.Latitude = CType(FormatSF(CDbl(LocNode.ChildNodes.Item(1).InnerText), 4), Single)
                CliDat.Longitude = CType(FormatSF(CDbl(LocNode.ChildNodes.Item(2).InnerText), 4), Single)
                CliDat.Altitude = CType(FormatSF(CDbl(LocNode.ChildNodes.Item(3).InnerText), 4), Single)
                CliDat.GroundTemp = CType(FormatSF(CDbl(LocNode.ChildNodes.Item(4).InnerText), 4), Single)
                CliDat.warmGroundTemp = CType(FormatSF(CDbl(LocNode.ChildNodes.Item(5).InnerText), 4), Single)
                'read months
                CliDat.MinDryBulb = CType(FormatSF(CDbl(MonthNode.ChildNodes.Item(0).InnerText), 4), Single)
                ' Time fields are converted straight from their text without FormatSF. All numeric
                ' text in this routine is parsed with the current culture's number format.
                CliDat.TimeMinDryBulb = CType(MonthNode.ChildNodes.Item(2).InnerText, Single)
                CliDat.MaxDryBulb = CType(FormatSF(CDbl(MonthNode.ChildNodes.Item(3).InnerText), 4), Single)
                CliDat.TimeMaxDryBulb = CType(MonthNode.ChildNodes.Item(5).InnerText, Single)
                CliDat.warmMinDryBulb = CType(FormatSF(CDbl(MonthNode.ChildNodes.Item(6).InnerText), 4), Single)
                CliDat.warmTimeMinDryBulb = CType(MonthNode.ChildNodes.Item(8).InnerText, Single)
                CliDat.warmMaxDryBulb = CType(FormatSF(CDbl(MonthNode.ChildNodes.Item(9).InnerText), 4), Single)
                ' Positions 1, 4, 7 and 10 are not read.
                CliDat.warmTimeMaxDryBulb = CType(MonthNode.ChildNodes.Item(11).InnerText, Single)
                CliDat.DirectSolarFactor = CType(FormatSF(CDbl(MonthNode.ChildNodes.Item(12).InnerText), 4), Single)
                CliDat.DiffuseSolarFactor = CType(FormatSF(CDbl(MonthNode.ChildNodes.Item(13).InnerText), 4), Single)
                CliDat.Cloudiness = CType(FormatSF(CDbl(MonthNode.ChildNodes.Item(14).InnerText), 4), Single)
                CliDatDB(MonID, LocID) = CliDat
                MonID += 1
            Next MonthNode
            LocID += 1
        Next LocNode
    End Sub

    ''' <summary>
    ''' Opens the file for reading with FileShare.None, which fails while another process has the
    ''' file open, and closes it at once. intException is set to 0 when the open succeeds, 1 for an
    ''' IOException such as a sharing conflict, and 2 for any other error. Both error cases show a
    ''' message box; for case 1, the box's caption asks the user to close the file.
    ''' </summary>
    Sub CheckFileOpen(ByVal FileName As String, ByRef intException As Integer)
        Try
            Dim fileread As IO.FileStream
            fileread = IO.File.Open(FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
            fileread.Close()
            fileread.Dispose()
            fileread = Nothing
            intException = 0
        Catch ex As IO.IOException
            MessageBox.Show(ex.Message, "Please close the file " & FileName & " and press OK to continue.")
            intException = 1
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Unknown error occured")
            intException = 2
        End Try
    End Sub

    ''' <summary>
    ''' Marks the data point nearest the mouse on a chart divided into 24 equal intervals.
    ''' arrayofseries is read late-bound as a 2-D array indexed (timestep, series), using rows 0 to
    ''' 23. datapoints shifts those rows down by one and copies row 23 into row 0, so chart position
    ''' k shows timestep k-1 and positions 0 and 24 both show the last timestep.
    ''' </summary>
    Public Sub premarkpoint(ByRef premycanv As Canvas, ByRef prePlotOriginXPos As Double, _
                            ByRef prePlotOriginYPos As Double, _
                            ByRef prePlotWidth As Double, ByRef prePlotHeight As Double, _
                            ByRef minY() As Double, ByRef maxY() As Double, _
                            ByRef arrayofseries As Object)

        Dim ConID As Integer
        Dim numOfPoints As Integer
        Dim numOfConstructions As Integer
        Dim TimestepID As Integer
        Dim datapoints(,) As Double
        numOfConstructions = UBound(arrayofseries, 2)
        numOfPoints = 23
        Dim ydisplayPoints(numOfConstructions) As Double
        Dim rawyPoints(numOfConstructions) As Double
        Dim ydist(numOfConstructions) As Double
        ReDim datapoints(numOfPoints + 1, numOfConstructions)
        Dim closestid As Integer
        Dim closestX As Double
        Dim closestY As Double

        Dim rawY As Double

        For TimestepID = 0 To numOfPoints
            For ConID = 0 To numOfConstructions
                datapoints(TimestepID + 1, ConID) = CDbl(arrayofseries(TimestepID, ConID))
            Next ConID
        Next TimestepID

        For ConID = 0 To numOfConstructions
            datapoints(0, ConID) = CDbl(arrayofseries(numOfPoints, ConID))
        Next ConID

        ' A series whose min equals its max would divide by zero in the y scaling below, so its
        ' range is widened by 1 in each direction. minY and maxY are passed ByRef, so the caller's
        ' arrays change too.
        For ConID = 0 To numOfConstructions
            If System.Math.Abs(minY(ConID) - maxY(ConID)) < 0.000001 Then
                minY(ConID) = minY(ConID) - 1
                maxY(ConID) = maxY(ConID) + 1
            End If
        Next

        'find mouse position in graph
        Dim mypoint As Point
        ' For example, origin x 60, width 480 and mouse x 195 give 135 * 24 / 480 = 6.75. That
        ' rounds to position 7, which is drawn at 7 * 20 + 60 = 200. A fraction of exactly .5
        ' rounds up.
        Dim truemouse As Double
        mypoint = Mouse.GetPosition(premycanv)
        truemouse = (mypoint.X - prePlotOriginXPos) * 24 / prePlotWidth

        If truemouse >= 0 And truemouse < 24 Then
            If Math.Abs(Math.Floor(truemouse) - truemouse) < Math.Abs(Math.Ceiling(truemouse) - truemouse) Then
                closestid = CInt(Math.Floor(truemouse))
            Else
                closestid = CInt(Math.Ceiling(truemouse))
            End If
            closestX = (closestid * prePlotWidth / 24) + prePlotOriginXPos

            'find closest y
            For ConID = 0 To numOfConstructions
                ' Maps each series value to canvas y using that series' own range: origin y minus
                ' the value's share of the range times the plot height, so larger values sit
                ' higher on the canvas.
                ydisplayPoints(ConID) = prePlotOriginYPos - ((datapoints(closestid, ConID) _
                    - minY(ConID)) * prePlotHeight / (maxY(ConID) - minY(ConID)))
                rawyPoints(ConID) = datapoints(closestid, ConID)
                ydist(ConID) = Math.Abs(mypoint.Y - ydisplayPoints(ConID))
            Next ConID

            ' From here on, closestid is a series index rather than a time position: it picks the
            ' series whose point is vertically nearest the mouse, taking the first one on a tie.
            closestid = Array.IndexOf(ydist, ydist.Min)

            'mark the point if cursor is within 15 pixels of it
            If ydist.Min < 15 Then
                ' A point is marked only within 15 units vertically; its x position was already
                ' snapped above.
                closestY = ydisplayPoints(closestid)

                rawY = rawyPoints(closestid)

                'mark point
                markpoint(premycanv, closestX, closestY, 3)
                ' The label shows the raw data value rather than the canvas y, formatted by
                ' FormatSF with 4.
                addsometext(premycanv, FormatSF(rawY, 4).ToString, closestX, closestY, Colors.Gray)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Draws a filled grey circle of radius r; offsetting its top-left corner by r centres it on
    ''' (x, y).
    ''' </summary>
    Public Sub markpoint(ByRef mycanv As Canvas, ByVal x As Double, ByVal y As Double, ByVal r As Double)
        Dim myellipse As New Ellipse
        myellipse.Stroke = Brushes.Gray
        myellipse.Fill = Brushes.Gray
        myellipse.Width = r * 2
        myellipse.Height = r * 2
        mycanv.Children.Add(myellipse)
        Canvas.SetLeft(myellipse, x - r)
        Canvas.SetTop(myellipse, y - r)
    End Sub

End Module
