''' <summary>
''' Holds one construction element: a name, summary, opaque flag, blind and opaque-panel data, and
''' glazing for up to three panes with two cavities between them. Pane data, pane IDs and
''' user-modified flags are fixed arrays indexed 0 to 2, and cavities are indexed 0 to 1, so any
''' other index throws. The constructor sets NumOfPanes to 1 and fills every pane and cavity slot so
''' that CopyFrom can copy into them.
''' </summary>
Public Class ConstructionElementData
    Public m_Name As String = "Default"

    Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Summary As String
    Public Opaque As Boolean
    Public Blind As New BlindData
    Public OpaquePanel As New OpaqueElementData

    Public NumOfPanes As Integer
    Private UserModifiedPaneArray(2) As Boolean

    Private GlazingPaneArray(2) As GlassData
    Function GlazingPane(ByRef ID As Integer) As GlassData
        GlazingPane = GlazingPaneArray(ID)
    End Function
    Private GlazingPaneIDArray(2) As Integer
    Private GlazingCavityArray(1) As GlazingCavityData
    Function GlazingCavity(ByRef ID As Integer) As GlazingCavityData
        GlazingCavity = GlazingCavityArray(ID)
    End Function
    Function GlazingPaneID(ByRef ID As Integer) As Integer
        GlazingPaneID = GlazingPaneIDArray(ID)
    End Function
    Sub SetGlazingPaneID(ByRef ID As Integer, ByRef value As Integer)
        GlazingPaneIDArray(ID) = value
    End Sub

    Sub UserModify(ByRef Paneid As Integer)
        If UserModifiedPaneArray(Paneid) = False Then
            UserModifiedPaneArray(Paneid) = True

        End If
    End Sub

    ''' <summary>
    ''' The Boolean flag is widened to Integer, so True reads as -1 and False as 0; CopyFrom
    ''' converts it back to Boolean when it stores it.
    ''' </summary>
    Function UserModifiedPane(ByRef Paneid As Integer) As Integer
        Return UserModifiedPaneArray(Paneid)
    End Function

    Sub SetUserModifiedPane(ByRef Paneid As Integer, ByRef value As Boolean)
        UserModifiedPaneArray(Paneid) = value
    End Sub


    Sub New()
        Dim i As Integer
        NumOfPanes = 1
        For i = 0 To UBound(GlazingPaneArray)
            GlazingPaneArray(i) = New GlassData
        Next
        For i = 0 To UBound(GlazingCavityArray)
            GlazingCavityArray(i) = New GlazingCavityData
        Next
    End Sub
    ''' <summary>
    ''' Calls CopyFrom on this element's own blind, panel, pane and cavity objects instead of taking
    ''' the source's references. Name is not copied, and NumOfPanes does not limit how many slots
    ''' are copied.
    ''' </summary>
    Sub CopyFrom(ByRef CpyElem As ConstructionElementData)
        Dim i As Integer

        Summary = CpyElem.Summary
        Opaque = CpyElem.Opaque
        OpaquePanel.CopyFrom(CpyElem.OpaquePanel)
        Blind.CopyFrom(CpyElem.Blind)
        NumOfPanes = CpyElem.NumOfPanes

        For i = 0 To 2
            GlazingPaneIDArray(i) = CpyElem.GlazingPaneID(i)
            UserModifiedPaneArray(i) = CpyElem.UserModifiedPane(i)
            GlazingPane(i).CopyFrom(CpyElem.GlazingPane(i))
        Next
        For i = 0 To 1
            GlazingCavityArray(i).CopyFrom(CpyElem.GlazingCavity(i))
        Next
    End Sub

End Class
