' Plain data records for a facade calculation: project settings, opaque element properties, and
' the per-hour climate and facade results of a run. RunData owns 24 RunClimateData and 24
' RunFacadeData objects, one for each hour 0 to 23, and creates them in its constructor. It also
' keeps a ProjectData, a CaseData and a g-value table behind accessor methods. RunFacadeData grows
' its module array on demand through ModuleData. The CopyFrom methods copy every field from
' another instance.
Option Explicit On 

Public Class OpaqueElementData

    Public UValue As Single = -999
    Public LW_Ems_Out As Integer = -999
    Public LW_Ems_In As Integer = -999
    Public SW_Ref_Out As Integer = -999
    Public SW_Ref_In As Integer = -999

    ''' <summary>
    ''' Field-by-field copy; a Nothing argument throws NullReferenceException.
    ''' </summary>
    Public Sub CopyFrom(ByVal CpyOpaque As OpaqueElementData)

        UValue = CpyOpaque.UValue
        LW_Ems_Out = CpyOpaque.LW_Ems_Out
        LW_Ems_In = CpyOpaque.LW_Ems_In
        SW_Ref_Out = CpyOpaque.SW_Ref_Out
        SW_Ref_In = CpyOpaque.SW_Ref_In

    End Sub


End Class

Public Class ProjectData

    Public ProjectReference As String = "New Project"
    Public JobNumber As String
    Public PDAProject As String
    Public CreatedDate As String
    Public Client As String
    Public Description As String
    Public Latitude As Single = -999
    Public Altitude As Single = -999
    Public GroundReflectance As Single = -999
    Public Exposure As Integer
    Public ExtHTC As Single
    Public IntHTC As Single
    Public MaterialsDBFilename As String
    Public ClimateDBFilename As String
    Public UnitSystem As String
    Public SiteDetailsEntered As Boolean

    Public Sub New()

        UnitSystem = "SI"
        Exposure = 1
        ExtHTC = EXT_HTC_NORMAL
        MaterialsDBFilename = AppDomain.CurrentDomain.BaseDirectory & "Databases\FORTRANPDAmaterials.xml"
        ClimateDBFilename = AppDomain.CurrentDomain.BaseDirectory & "Databases\FORTRANclimate.xml"

    End Sub

    Public Sub CopyFrom(ByVal TmpProj As ProjectData)

        ProjectReference = TmpProj.ProjectReference
        JobNumber = TmpProj.JobNumber
        PDAProject = TmpProj.PDAProject
        CreatedDate = TmpProj.CreatedDate
        Client = TmpProj.Client
        Description = TmpProj.Description
        Latitude = TmpProj.Latitude
        Altitude = TmpProj.Altitude
        GroundReflectance = TmpProj.GroundReflectance
        Exposure = TmpProj.Exposure
        ExtHTC = TmpProj.ExtHTC
        IntHTC = TmpProj.IntHTC
        MaterialsDBFilename = TmpProj.MaterialsDBFilename
        ClimateDBFilename = TmpProj.ClimateDBFilename
        UnitSystem = TmpProj.UnitSystem
        SiteDetailsEntered = TmpProj.SiteDetailsEntered

    End Sub

End Class

Public Class RunFacadeData

    Public ValidData As Boolean
    Public ExtDryBulb As Single
    Public AirflowPerM As Single
    Public LeaveAirTemp As Single
    Public MeanCavityTemp As Single
    Public MeanBlindTemp As Single
    Public MeanIntSurfaceTemp As Single
    Public MeanExtSurfaceTemp As Single
    Public MeanLoadPerM As Single
    Public MeanSolarTransPerM As Single

    Public ModulesArray() As RunModuleData
    Public NumOfModules As Integer

    ''' <summary>
    ''' ModuleData grows the array first to the shared count and then to ModuleID, fills any empty
    ''' slots, and returns the requested one. For example, with NumOfModules 0, NumOfModules_Public
    ''' 3 and ModuleID 4, the array first becomes 0..2, then 0..4, NumOfModules becomes 5, and slot
    ''' 4 is returned. A negative ModuleID throws at the Return.
    ''' </summary>
    Public Function ModuleData(ByVal ModuleID As Integer) As RunModuleData

        ' The count grows to NumOfModules_Public and never shrinks, so module results kept by an
        ' earlier call survive.
        NumOfModules = Math.Max(NumOfModules, NumOfModules_Public)
        ReDim Preserve ModulesArray(0 To NumOfModules - 1)

        If ModuleID >= NumOfModules Then
            ReDim Preserve ModulesArray(0 To ModuleID)
            NumOfModules = ModuleID + 1
        End If

        ' Every slot up to NumOfModules is filled, so any index below the count returns a
        ' non-Nothing RunModuleData.
        For i = 1 To NumOfModules
            If ModulesArray(i - 1) Is Nothing Then
                ModulesArray(i - 1) = New RunModuleData
            End If
        Next

        Return (ModulesArray(ModuleID))

    End Function

End Class

Public Class RunModuleData

    Public CavityTemp As Single

    Public IntSurfaceTemp As Single
    Public Blind As Boolean
    Public BlindTemp As Single
    Public ExtSurfaceTemp As Single

    Public LoadPerM As Single
    Public SolarTransPerM As Single

    Private NumOfElems As Integer

End Class

Public Class RunClimateData

    Public ExtDryBulb As Single
    Public DirectRad As Single
    Public SkyDiffuseRad As Single
    Public GroundReflectedRad As Single

End Class

Public Class RunData

    Public RunName As String
    Public RunBy As String
    Public RunDate As String
    Public Summary As String

    Private ProjDat As New ProjectData
    Private CaseDat As New CaseData
    ''' <summary>
    ''' Both hourly arrays have fixed bounds 0 to 23, so an hour outside that range throws
    ''' IndexOutOfRangeException in ClimateData and FacadeData.
    ''' </summary>
    Public CliDat(0 To 23) As RunClimateData
    Public FacDat(0 To 23) As RunFacadeData
    Public ModulesArray() As RunModuleData
    ''' <summary>
    ''' The table starts at 2 by 2; SizeGValues must run before any index above 1 is used.
    ''' </summary>
    Private GValueDat(0 To 1, 0 To 1) As Single

    ''' <summary>
    ''' The stored object itself is returned, so changes made by a caller alter this run's project
    ''' data.
    ''' </summary>
    Public Function ProjectInfo() As ProjectData

        ProjectInfo = ProjDat

    End Function

    Public Function CaseInfo() As CaseData

        CaseInfo = CaseDat

    End Function

    Public Function ClimateData(ByVal hour As Integer)

        ClimateData = CliDat(hour)

    End Function

    Public Function FacadeData(ByVal hour As Integer)

        FacadeData = FacDat(hour)

    End Function

    Public Function GValues(ByVal ModuleID As Integer, ByVal Element As Integer) As Single

        GValues = GValueDat(ModuleID, Element)

    End Function

    Public Sub SetGValues(ByVal ModuleID As Integer, ByVal Element As Integer, ByVal value As Single)

        GValueDat(ModuleID, Element) = value

    End Sub

    Public Sub SizeGValues(ByVal MaxModules As Integer, ByVal MaxElems As Integer)

        ' ReDim without Preserve discards every stored g-value. Bounds are inclusive, so
        ' MaxModules 3 gives 4 rows.
        ReDim GValueDat(0 To MaxModules, 0 To MaxElems)

    End Sub

    ''' <summary>
    ''' ElemDatID counts from 1: the array is grown when the ID exceeds NumOfElemDats, and the entry
    ''' at ElemDatID - 1 is returned.
    ''' </summary>
    Public Function ElemDatInfo(ByVal ElemDatID As Integer)

        If ElemDatID > NumOfElemDats Then
            ReDim Preserve ElemDats(0 To ElemDatID)
            NumOfElemDats = ElemDatID
        End If

        Return (ElemDats(ElemDatID - 1))

    End Function

    Public Function AnyValidDataHours() As Boolean

        If NumOfValidDataHours() = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Counts the hours, out of the fixed 24, whose facade data is flagged valid; AnyValidDataHours
    ''' is True only when this count is above zero.
    ''' </summary>
    Public Function NumOfValidDataHours() As Integer

        Dim i, count As Integer

        count = 0

        For i = 0 To 23
            If FacadeData(i).ValidData = True Then
                count = count + 1
            End If
        Next

        Return (count)

    End Function

    ''' <summary>
    ''' Filling both arrays here lets NumOfValidDataHours read ValidData on every hour without
    ''' meeting Nothing.
    ''' </summary>
    Public Sub New()

        For i = 1 To 24
            CliDat(i - 1) = New RunClimateData
        Next

        For i = 1 To 24
            FacDat(i - 1) = New RunFacadeData
        Next

    End Sub

End Class
