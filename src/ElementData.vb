''' <summary>
''' Stores one construction as a name, two layer counts, a U and Y value with an IsUYConstruction
''' flag, internal and wall flags, and 24 slots. Each slot holds a construction element ID and a 2
''' by 2 block of thicknesses. Every backing field is public, so the properties and direct field
''' access read and write the same storage. The constructor marks unset numbers with -999, and
''' CopyFrom reproduces a whole element slot by slot.
''' </summary>
Public Class ElementData

    Property Name As String
        Get
            Name = myName
        End Get
        Set(ByVal value As String)
            myName = value
        End Set
    End Property



    ''' <summary>
    ''' As the default property, elem(i) reads or sets the layer count at index 0 or 1; any other
    ''' index throws IndexOutOfRangeException.
    ''' </summary>
    Default Property NumLayers(ByVal i As Integer) As Integer
        Get
            NumLayers = myNumLayers(i)
        End Get
        Set(ByVal value As Integer)

            myNumLayers(i) = value
        End Set
    End Property
    Property IsUYConstruction As Boolean
        Get
            IsUYConstruction = myIsUYConstruction
        End Get
        Set(ByVal value As Boolean)
            myIsUYConstruction = value
        End Set
    End Property

    Property UConstruction As Double
        Get
            UConstruction = myUConstruction
        End Get
        Set(ByVal value As Double)
            myUConstruction = value
        End Set
    End Property

    Property YConstruction As Double
        Get
            YConstruction = myYConstruction
        End Get
        Set(ByVal value As Double)
            myYConstruction = value
        End Set
    End Property

    Property IsInternal As Boolean
        Get
            IsInternal = myIsInternal
        End Get
        Set(ByVal value As Boolean)
            myIsInternal = value
        End Set
    End Property

    Property IsWall As Boolean
        Get
            IsWall = myIsWall
        End Get
        Set(ByVal value As Boolean)
            myIsWall = value
        End Set
    End Property

    ''' <summary>
    ''' Indexed as (slot 0 to 23, 0 to 1, 0 to 1); the first index matches the 24 slots of
    ''' myConstrElemID.
    ''' </summary>
    Public myThickness(23, 1, 1) As Single
    Public myConstrElemID(23) As Integer

    Public myName As String
    Public myIsUYConstruction As Boolean
    Public myUConstruction As Double
    Public myYConstruction As Double
    Public myNumLayers(1) As Integer

    Public myIsInternal As Boolean
    Public myIsWall As Boolean

    ''' <summary>
    ''' Copies every field, so the copy shares nothing with CpyElem. A Nothing argument throws.
    ''' </summary>
    Sub CopyFrom(ByVal CpyElem As ElementData)

        Dim i, j, k As Integer
        myName = CpyElem.myName
        myIsUYConstruction = CpyElem.myIsUYConstruction
        myUConstruction = CpyElem.myUConstruction
        myYConstruction = CpyElem.myYConstruction
        myIsInternal = CpyElem.myIsInternal
        myIsWall = CpyElem.myIsWall
        For i = 0 To 1
            myNumLayers(i) = CpyElem.myNumLayers(i)
        Next
        ' Walks the 24 slots and copies the four thickness values and the ID of each one. The
        ' index order matches the Thickness property, so each value lands in the same cell.
        For k = 0 To 23
            For j = 0 To 1
                For i = 0 To 1
                    myThickness(k, j, i) = CpyElem.Thickness(k, j, i)
                Next
            Next
            myConstrElemID(k) = CpyElem.ConstrElemID(k)
        Next


    End Sub


    Property Thickness(ByVal i As Integer, ByVal j As Integer, ByVal k As Integer) As Single
        Get
            Thickness = myThickness(i, j, k)
        End Get
        Set(ByVal value As Single)
            myThickness(i, j, k) = value
        End Set
    End Property

    Property ConstrElemID(ByVal i As Integer) As Integer
        Get
            ConstrElemID = myConstrElemID(i)
        End Get
        Set(ByVal value As Integer)
            myConstrElemID(i) = value
        End Set
    End Property






    Sub New()
        Dim i, j, k As Integer

        myName = "New Construction"
        For i = 0 To 1
            myNumLayers(i) = 0
        Next
        myIsUYConstruction = False
        ' -999 is the unset marker, and it is also used for every ID and thickness below; layer
        ' counts start at 0 instead.
        myUConstruction = -999
        myYConstruction = -999
        myIsInternal = False
        myIsWall = True
        For i = 0 To 23
            myConstrElemID(i) = -999
            For j = 0 To 1
                For k = 0 To 1
                    myThickness(i, j, k) = -999
                Next
            Next
        Next
    End Sub

End Class
