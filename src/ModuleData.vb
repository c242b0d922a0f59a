''' <summary>
''' Holds one module's settings: an internal-shade flag, a distance from base, 24 cavity shade
''' convective gain values and a resizable list of ElementData. The constructor sizes the list to
''' three and sets the distance and every gain to -999, the same value a blank gain input stores.
''' CopyFrom resizes first, so every target slot exists before each ElementData copies its
''' counterpart.
''' </summary>
Public Class ModuleData
    Public ElementArray As ElementData()

    Public myInternalShade As Boolean
    Public myInternalDistanceFromBase As Single
    Public NumberOfElements As Integer = 1
    Public CavityShadeConvGainArray(23) As Single

    Public Property InternalShade() As Boolean
        Get
            Return myInternalShade
        End Get
        Set(ByVal value As Boolean)
            myInternalShade = value
        End Set
    End Property

    Public Property InternalDistanceFromBase() As Single
        Get
            Return myInternalDistanceFromBase
        End Get
        Set(ByVal value As Single)
            myInternalDistanceFromBase = value
        End Set
    End Property


    Sub SetNumOfElements(ByVal NumElements As Integer)
        ' ReDim Preserve keeps the existing entries, and the loop fills only new, empty slots.
        ' Starting from the initial count of 1, SetNumOfElements(3) runs counter from 1 to 3 and
        ' fills indices 0 to 2. When shrinking, the loop is skipped and trailing entries are
        ' dropped.
        ReDim Preserve ElementArray(NumElements - 1)
        For counter = NumberOfElements To NumElements
            If ElementArray(counter - 1) Is Nothing Then ElementArray(counter - 1) = New ElementData
        Next
        NumberOfElements = NumElements
    End Sub


    Function NumOfElements() As Integer
        Return NumberOfElements
    End Function

    Function Elements(ByVal ID As Integer) As ElementData
        Return ElementArray(ID)
    End Function

    Function CavityShadeConvGain(ByVal ID As Integer) As Single
        Return CavityShadeConvGainArray(ID)

    End Function

    Sub SetCavityShadeConvGain(ByVal ID As Integer, ByVal value As Object)
        ' Blank or Nothing input stores -999, while any other non-numeric input leaves the stored
        ' gain unchanged.
        If Convert.ToString(value) = "" Then
            CavityShadeConvGainArray(ID) = -999.0
        ElseIf IsNumeric(value) Then
            CavityShadeConvGainArray(ID) = value
        End If
    End Sub


    Sub CopyFrom(ByVal CpyMod As ModuleData)
        SetNumOfElements(CpyMod.NumOfElements)
        myInternalShade = CpyMod.InternalShade
        myInternalDistanceFromBase = CpyMod.InternalDistanceFromBase

        For TempCounter = 0 To 23
            SetCavityShadeConvGain(TempCounter, CpyMod.CavityShadeConvGain(TempCounter))
        Next

        For TempCounter = 0 To NumberOfElements - 1
            ElementArray(TempCounter).CopyFrom(CpyMod.Elements(TempCounter))

        Next

    End Sub


    Sub New()
        SetNumOfElements(3)

        myInternalDistanceFromBase = -999
        For Counter = 0 To 23
            CavityShadeConvGainArray(Counter) = -999.0
        Next
    End Sub

    Function FloorToFloorHeight() As Single
        For TempCounter = 0 To NumberOfElements - 1
            FloorToFloorHeight = FloorToFloorHeight
        Next
    End Function
End Class
