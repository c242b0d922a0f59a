' Runs one admittance calculation for a single case by copying its geometry, surface, weather and
' plant settings into fixed-size buffers and passing them to native routines. WEATHGEN runs first
' and produces 24 hourly direct and diffuse horizontal values from the case's latitude, elevation
' and month; those values then feed ADMITTANCE_METHOD together with the surface data. Results come
' back in hourly buffers and are copied into the public module arrays and TAIRSSWAvg, which keep
' their values until the next AdmitEngine call. Before the native call the output CSV is polled
' through CheckFileOpen, and the current directory is tested for write access.
Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Every native argument is ByRef except the output file name, and each array is passed as its
''' first element, which hands the routine the address of element 0 so it can read or write the rest
''' of the contiguous buffer. That is why every buffer in AdmitEngine is allocated to its full shape
''' before the call.
''' </summary>
Module modDLLCalls

    'The following statement is added to declare this subroutine
    Private Declare Sub ADMITTANCE_METHOD Lib "Resources\PDA_CALCDLL.dll" Alias "ADMITTANCE_METHOD" (ByRef VB_ICORT As Integer,
    ByRef VB_NUMB_SURFACES As Integer, ByRef VB_VOL As Single, ByRef RESIST As Single, ByRef VB_AWALL As Single,
    ByRef VB_A As Single, ByRef VB_AGLASS As Single, ByRef VB_U As Single, ByRef VB_Y As Single, ByRef VB_YLEAD As Single,
    ByRef VB_DFACT As Single, ByRef VB_DFLAG As Single, ByRef VB_SFFACT As Single, ByRef VB_SFDEL As Single,
    ByRef VB_ABSORB As Single, ByRef VB_ORIEN As Single, ByRef VB_TILT As Single, ByRef VB_IAMEXT_REAL As Single,
    ByRef VB_TADJ As Single, ByRef VB_GREF As Single, ByRef VB_RLATD As Single, ByRef VB_MONTH As Integer,
    ByRef VB_IDAY As Integer, ByRef VB_SOLAR_ON_HOUR_REAL As Single, ByRef VB_GROUNDTEMP As Single,
    ByRef VB_TDRY As Single, ByRef VB_QHDIR As Single, ByRef VB_QHDIF As Single, ByRef VB_CLOUD As Single, ByRef VB_CAGAIN As Single,
    ByRef VB_VENT_RATE As Single, ByRef VB_UGLAS As Single, ByRef VB_SFGLASS As Single, ByRef VB_SFDELGL As Single,
    ByRef VB_ELEDAT As Single, ByRef VB_GLASS_NLAY As Integer, ByRef VB_PCGRAD As Single, ByRef VB_TSET As Single,
    ByRef VB_IPLTON As Integer, ByRef VB_IPLTOFF As Integer, ByRef VB_R As Single, ByRef VB_RADLIM As Single,
    ByRef VB_SHD As Single, ByRef VB_SHADEDIFFUSE_REAL As Single, ByRef VB_WINDOWHEIGHT As Single,
    ByRef VB_WINDOWWIDTH As Single, ByRef VB_WINDOWMULT As Single, ByRef VB_ADDHOUR As Single, ByRef VB_IERR As Integer, ByRef VB_TAIRSSW As Single,
    ByRef VB_TAIRSSW2 As Single, ByRef VB_SOLGAIN As Single, ByRef VB_CONGAIN As Single, ByRef VB_VENGAIN As Single,
    ByRef VB_INTGAIN As Single, ByRef VB_MASGAIN As Single, ByVal VB_OUTFILE As String)

    ''' <summary>
    ''' Called with the first elements of two 24-slot buffers, which it fills with the hourly values
    ''' described below.
    ''' </summary>
    Private Declare Sub WEATHGEN Lib "Resources\Weathgendll.dll" Alias "WEATHGEN" (ByRef VB_year As Integer, ByRef VB_MONTH As Integer, ByRef VB_IDAY As Integer, ByRef VB_RLATD As Single, ByRef VB_long As Single, ByRef VB_ele As Single, ByRef VB_turbclas As Integer, ByRef VB_DIRECT_HORIZ As Single, ByRef VB_DIFFUSE_HORIZ As Single)
    'WEATHGEN TAKES IN
    'VB_year         Integer             as year
    'VB_MONTH        Integer             As wanted month
    'VB_IDAY         Integer             As wanted day
    'VB_RLATD        single              as latitude
    'VB_long         Single              as longatude
    'VB_ele          Single              as ELEVATION (m)
    'VB_turbclas     Integer             as TURBIDITY 1-5
    'WEATHGEN RETURNS

    'VB_DIRECT_HORIZ()    Array of single 24hr    as direct horizontal
    'VB_DIFFUSE_HORIZ()   Array of single 24hr    as diffuse horizontal


    Public VB_IERR As Integer
    ''' <summary>
    ''' VB_IERR above is module-level, so the error code written by ADMITTANCE_METHOD can still be
    ''' read after AdmitEngine returns. TAIRSSWAvg is the mean of the 24 hourly TAIRSSW results;
    ''' values summing to 480 give 20.
    ''' </summary>
    Public TAIRSSWAvg As Double

    ''' <summary>
    ''' Indexed by hour 0 to 23 and widened from Single to Double; TEXTout holds the outside
    ''' temperature input rather than a computed result.
    ''' </summary>
    Public TAIRSSWout(23) As Double, TEXTout(23) As Double

    ''' <summary>
    ''' Hourly gain results copied straight from the native output buffers on each run.
    ''' </summary>
    Public SOLGAINout(23) As Single, CONGAINout(23) As Single, VENGAINout(23) As Single, INTGAINout(23) As Single, MASGAINout(23) As Single

    ''' <summary>
    ''' Caseid selects the entry in Cases; nothing is returned, and all results land in the
    ''' module-level fields.
    ''' </summary>
    Public Sub AdmitEngine(ByVal Caseid As Integer)

        Dim VB_OUTFILE As String
        Dim RSO_in() As Single, VB_AWALL() As Single, VB_A() As Single, VB_AGLASS() As Single
        Dim Vb_u() As Single, Vb_y() As Single, VB_YLEAD() As Single
        Dim VB_DFACT() As Single, VB_DFLAG() As Single
        Dim VB_SFFACT() As Single, VB_SFDEL() As Single
        Dim VB_ABSORB() As Single, VB_ORIEN() As Single, VB_TILT() As Single, VB_IAMEXT_REAL() As Single, VB_TADJ() As Single
        Dim VB_GREF As Single, VB_RLATD As Single, VB_GROUNDTEMP As Single, VB_Month As Integer, VB_IDay As Integer
        Dim VB_SOLAR_ON_HOUR_REAL As Single
        Dim VB_TAO() As Single, VB_QHDIR() As Single, VB_QHDIF() As Single, VB_CLOUD() As Single, VB_CAGAIN() As Single
        Dim VB_VENT_RATE() As Single
        Dim VB_UGLAS() As Single, VB_SFGLASS() As Single, VB_SFDELGL() As Single
        Dim VB_ELEDAT(,,) As Single, VB_GLASS_NLAY() As Integer
        Dim VB_PCGRAD As Single
        Dim VB_TSET As Single, VB_IPLTON As Integer, VB_IPLTOFF As Integer, VB_R As Single
        Dim VB_RADLIM As Single, VB_SHD(,,) As Single, VB_SHADEDIFFUSE_REAL As Single, VB_CALCMODE As Long
        Dim VB_WINDOWHEIGHT() As Single, VB_WINDOWWIDTH() As Single, VB_WINDOWMULT() As Single
        Dim VB_ELE As Single, VB_LONG As Single, VB_year As Integer
        Dim VB_TURBCLASS As Integer
        Dim VB_TAIRSSW() As Single, VB_TAIRSSW2() As Single
        Dim VB_DIRECT_HORIZ() As Single, VB_DIFFUSE_HORIZ() As Single
        Dim VB_SOLGAIN() As Single, VB_CONGAIN() As Single, VB_VENGAIN() As Single
        Dim VB_INTGAIN() As Single, VB_MASGAIN() As Single, VB_ADDHOUR As Single
        Dim VB_NUMB_SURFACES As Long, VB_VOL As Single

        Dim tempfileOpen As Integer
        Dim TAIRSSWOK As Boolean
        Dim TestFile As StreamWriter

        'Has to be dimensioned as needed to be
        ReDim RSO_in(1)

        ' Surface buffers have 20 slots (0 to 19) and hourly buffers 24; a case with more than 20
        ' surfaces raises IndexOutOfRangeException in the fill loops, and slots above the surface
        ' count stay zero.
        ReDim VB_AWALL(19), VB_A(19), VB_AGLASS(19)
        ReDim Vb_u(19), Vb_y(19), VB_YLEAD(19)

        ReDim VB_DFACT(19), VB_DFLAG(19)
        ReDim VB_SFFACT(19), VB_SFDEL(19)
        ReDim VB_ABSORB(19), VB_ORIEN(19), VB_TILT(19), VB_IAMEXT_REAL(19), VB_TADJ(19)

        ReDim VB_TAO(23), VB_QHDIR(23), VB_QHDIF(23), VB_CLOUD(23), VB_CAGAIN(23)
        ReDim VB_VENT_RATE(23)

        ReDim VB_UGLAS(19), VB_SFGLASS(19), VB_SFDELGL(19)
        ' The last index of ELEDAT (10 by 15) and SHD (10 by 10) is the surface slot, matching the
        ' per-surface buffers.
        ReDim VB_ELEDAT(9, 14, 19), VB_GLASS_NLAY(19)

        ReDim VB_SHD(9, 9, 19)
        ReDim VB_WINDOWHEIGHT(19), VB_WINDOWWIDTH(19), VB_WINDOWMULT(19)

        ReDim VB_TAIRSSW(23), VB_TAIRSSW2(23)

        ReDim VB_SOLGAIN(23), VB_CONGAIN(23), VB_VENGAIN(23), VB_INTGAIN(23), VB_MASGAIN(23)

        ReDim VB_DIRECT_HORIZ(23), VB_DIFFUSE_HORIZ(23)

        'tempfileopen found if a file is open that we dont want to acess
        tempfileOpen = 1

        'Get the no of surfaces in easy to read variables

        VB_CALCMODE = Cases(Caseid).sngCalcMode
        ' This count bounds every per-surface loop below.
        VB_NUMB_SURFACES = Cases(Caseid).intNumb_Surfaces

        'budget is in cubic metres
        VB_VOL = Cases(Caseid).PDALength * Cases(Caseid).PDADepth * Cases(Caseid).PDAHeight

        ' Both Rso values are copied whatever the surface count.
        For k As Integer = 0 To 1
            RSO_in(k) = Cases(Caseid).Rso_in(k)
        Next

        For k As Long = 0 To VB_NUMB_SURFACES - 1

            VB_AWALL(k) = Cases(Caseid).sngAWall(k)

            ' Opaque area is wall area less window area times the window count; a 12 m² wall with
            ' two 1.5 m² windows gives 9.
            VB_A(k) = Cases(Caseid).sngAWall(k) - Cases(Caseid).sngWindowArea(k) * Cases(Caseid).intWindowMult(k)
            VB_AGLASS(k) = Cases(Caseid).sngWindowArea(k)
            Vb_u(k) = Cases(Caseid).sngUValue(k)
            Vb_y(k) = Cases(Caseid).sngYValue(k)

            VB_YLEAD(k) = Cases(Caseid).sngLagY(k)
            VB_DFACT(k) = Cases(Caseid).sngDFact(k)
            VB_DFLAG(k) = Cases(Caseid).sngLagDFact(k)
            VB_SFFACT(k) = Cases(Caseid).sngSF(k)
            VB_SFDEL(k) = Cases(Caseid).sngSFLag(k)

            VB_ABSORB(k) = Cases(Caseid).sngSWAbsorb(k)

            VB_ORIEN(k) = Cases(Caseid).PDAOrientation(k)
            VB_IAMEXT_REAL(k) = Cases(Caseid).sngIAMEXT(k)
            ' Every active surface gets the same adjustment value of 20.
            VB_TADJ(k) = 20

        Next k

        'Unless specified different earlier repeat the default tilts and orientations from scalc here


        VB_TILT(0) = 90
        ' Together with slot 0 above, slots 0 to 5 get fixed tilts whatever the case holds: 0 to 3
        ' at 90, 4 at 0 and 5 at 180, with later slots left at 0.
        VB_TILT(1) = 90
        VB_TILT(2) = 90
        VB_TILT(3) = 90
        VB_TILT(4) = 0
        VB_TILT(5) = 180

        VB_GREF = Cases(Caseid).GroundReflectance
        VB_RLATD = Cases(Caseid).Latitude

        VB_Month = Cases(Caseid).Month

        ' Day 15 is used for both the weather generation and the admittance run, so each month is
        ' represented by a single day.
        VB_IDay = 15

        VB_SOLAR_ON_HOUR_REAL = 0

        'Global climate change parameter in K
        VB_GROUNDTEMP = Cases(Caseid).GroundTemp + Cases(Caseid).sngClimateChange

        'Hack to force same startup for utopia cases on : use year 2010
        VB_year = 2010

        ' Longitude is passed as 0 regardless of the case.
        VB_LONG = 0
        'altitude and climate adaption 
        VB_ELE = Cases(Caseid).Altitude
        VB_TURBCLASS = Cases(Caseid).intTurbClass

        ' This must run before the hourly loop, which copies its two outputs into QHDIR and QHDIF.
        WEATHGEN(VB_year, VB_Month, VB_IDay, VB_RLATD, VB_LONG, VB_ELE, VB_TURBCLASS, VB_DIRECT_HORIZ(0), VB_DIFFUSE_HORIZ(0))

        ' Cloud is forced to 0 for every hour, so only the generated irradiance reaches the
        ' calculation.
        For k As Integer = 0 To 23
            VB_TAO(k) = Cases(Caseid).sngTAO(k)
            VB_QHDIR(k) = VB_DIRECT_HORIZ(k)
            VB_QHDIF(k) = VB_DIFFUSE_HORIZ(k)
            VB_CLOUD(k) = 0
            VB_CAGAIN(k) = Cases(Caseid).sngCAGain(k)
            VB_VENT_RATE(k) = Cases(Caseid).sngVentRate(k)
        Next k

        For k As Long = 0 To VB_NUMB_SURFACES - 1

            VB_UGLAS(k) = Cases(Caseid).sngGlazingUValue(k)
            VB_SFGLASS(k) = Cases(Caseid).sngSFGlass(k)
            VB_SFDELGL(k) = Cases(Caseid).sngSFDelGl(k)

        Next k

        'Set up the ELEDAT array

        For Variable1 As Integer = 0 To 9
            ' Copies the full 10 by 15 block for each active surface; blocks for higher surface
            ' slots stay zero.
            For Variable2 As Integer = 0 To 14
                For k As Long = 0 To VB_NUMB_SURFACES - 1
                    VB_ELEDAT(Variable1, Variable2, k) = Cases(Caseid).sngPDA_ELEDAT(Variable1, Variable2, k)
                Next
            Next
        Next



        For k As Long = 0 To VB_NUMB_SURFACES - 1
            VB_GLASS_NLAY(k) = Cases(Caseid).intGLASS_NLAY(k)
        Next

        VB_PCGRAD = Cases(Caseid).sngPcgRad

        VB_TSET = Cases(Caseid).sngPlantSetPoint

        'Ensures that when plant time switch is not on, it is always off
        VB_IPLTON = Cases(Caseid).intPlantOn + 1
        ' Both plant hours are raised by one before the call, so an on hour of 8 and an off hour
        ' of 18 are passed as 9 and 19.
        VB_IPLTOFF = Cases(Caseid).intPlantOff + 1

        'Says what the radiator % controls need to be set to which is separate from the design amount of radiator in the PDA
        If Cases(Caseid).sngCalcMode = 2 Then
            ' Calc mode 2 passes no radiator fraction; otherwise the plant percentage becomes a
            ' fraction, so 75 gives 0.75.
            VB_R = 0
        Else
            VB_R = Cases(Caseid).sngPlantPcgRad / 100
        End If

        ' The blind level from the case is passed as the radiation limit.
        VB_RADLIM = Cases(Caseid).sngBlindLevel


        For Variable1 As Integer = 0 To 9
            For Variable2 As Integer = 0 To 9
                For k As Long = 0 To VB_NUMB_SURFACES - 1
                    ' Same per-surface copy as ELEDAT, over a 10 by 10 block.
                    VB_SHD(Variable1, Variable2, k) = Cases(Caseid).sngPDA_SHD(Variable1, Variable2, k)
                Next
            Next
        Next

        'as we currently have no internal blinds
        VB_SHADEDIFFUSE_REAL = 1


        For k As Long = 0 To VB_NUMB_SURFACES - 1
            VB_WINDOWHEIGHT(k) = Cases(Caseid).sngWindowHeight(k)
            VB_WINDOWWIDTH(k) = Cases(Caseid).sngWindowLength(k)
            ' The window width comes from sngWindowLength, and the integer multiplier is passed as
            ' a Single.
            VB_WINDOWMULT(k) = Cases(Caseid).intWindowMult(k)
        Next

        VB_ADDHOUR = 0

        ' Calc mode 1 writes to the cooling CSV and every other mode to the temperature CSV; the
        ' check runs only when that file already exists.
        If VB_CALCMODE = 1 Then
            VB_OUTFILE = strCSVFileNameCOOL
            If File.Exists(strCSVFileNameCOOL) Then
                ' tempfileOpen starts at 1, so CheckFileOpen runs at least once, and the loop
                ' repeats until tempfileOpen reads zero after a call.
                Do While tempfileOpen <> 0
                    CheckFileOpen(strCSVFileNameCOOL, tempfileOpen)
                Loop
            End If
        Else
            VB_OUTFILE = strCSVFileNameTEMP
            If File.Exists(strCSVFileNameTEMP) Then
                Do While tempfileOpen <> 0
                    CheckFileOpen(strCSVFileNameTEMP, tempfileOpen)
                Loop
            End If
        End If

        ' Creating and deleting a probe file shows whether the current directory can be written
        ' before the native routine runs.
        strCurrSsheetDir = Directory.GetCurrentDirectory()
        Try
            TestFile = New StreamWriter(strCurrSsheetDir & "\PDAtest.txt")
            TestFile.Close()
            If File.Exists(strCurrSsheetDir & "\PDAtest.txt") Then
                File.Delete(strCurrSsheetDir & "\PDAtest.txt")
            End If
        Catch ex As Exception
            ' On any failure in the probe, both the recorded directory and the process current
            ' directory switch to the fixed fallback folder.
            strCurrSsheetDir = "C:\Temp"
            Directory.SetCurrentDirectory("C:\Temp\")
        End Try

        ' The scalar inputs and the first element of each buffer go in; VB_IERR, the two TAIRSSW
        ' buffers and the five gain buffers are filled by the routine.
        ADMITTANCE_METHOD(VB_CALCMODE, VB_NUMB_SURFACES, VB_VOL, RSO_in(0), VB_AWALL(0),
        VB_A(0), VB_AGLASS(0), Vb_u(0), Vb_y(0), VB_YLEAD(0), VB_DFACT(0), VB_DFLAG(0),
        VB_SFFACT(0), VB_SFDEL(0), VB_ABSORB(0), VB_ORIEN(0), VB_TILT(0), VB_IAMEXT_REAL(0),
        VB_TADJ(0), VB_GREF, VB_RLATD, VB_Month, VB_IDay, VB_SOLAR_ON_HOUR_REAL, VB_GROUNDTEMP,
        VB_TAO(0), VB_QHDIR(0), VB_QHDIF(0), VB_CLOUD(0), VB_CAGAIN(0), VB_VENT_RATE(0),
        VB_UGLAS(0), VB_SFGLASS(0), VB_SFDELGL(0), VB_ELEDAT(0, 0, 0), VB_GLASS_NLAY(0),
        VB_PCGRAD, VB_TSET, VB_IPLTON, VB_IPLTOFF, VB_R, VB_RADLIM, VB_SHD(0, 0, 0),
        VB_SHADEDIFFUSE_REAL, VB_WINDOWHEIGHT(0), VB_WINDOWWIDTH(0), VB_WINDOWMULT(0),
        VB_ADDHOUR, VB_IERR, VB_TAIRSSW(0), VB_TAIRSSW2(0), VB_SOLGAIN(0), VB_CONGAIN(0),
        VB_VENGAIN(0), VB_INTGAIN(0), VB_MASGAIN(0), VB_OUTFILE)

        ' Reset on every run so the average never carries over from a previous case.
        TAIRSSWAvg = 0
        For k As Integer = 0 To 23
            If VB_TAIRSSW(k) < VB_TAIRSSW2(k) Then
                TAIRSSWOK = True
            End If
            TAIRSSWAvg += VB_TAIRSSW(k)
            TAIRSSWout(k) = VB_TAIRSSW(k)
            TEXTout(k) = VB_TAO(k)
            SOLGAINout(k) = VB_SOLGAIN(k)
            CONGAINout(k) = VB_CONGAIN(k)
            VENGAINout(k) = VB_VENGAIN(k)
            INTGAINout(k) = VB_INTGAIN(k)
            MASGAINout(k) = VB_MASGAIN(k)
        Next
        ' Divides by 24 whatever the surface count, since the hourly buffers are always 24 long.
        TAIRSSWAvg /= 24

    End Sub

End Module
