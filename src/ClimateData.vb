''' <summary>
''' Holds one climate location's record: an ID and name, position and altitude, ground temperature,
''' daily minimum and maximum dry-bulb values with their times in a plain set and a "warm" set, two
''' solar factors, cloudiness and an Editable flag. Each property only reads or writes its own
''' backing field, with no checks or conversion. The backing fields are Public too, so callers may
''' use either the property or the field and get the same result. No member depends on another, and
''' no call order is required.
''' </summary>
Public Class ClimateData

    ''' <summary>
    ''' Editable is the only field the constructor leaves alone, so this initializer alone sets its
    ''' default of True.
    ''' </summary>
    Public m_Editable As Boolean = True
    ''' <summary>
    ''' LocationID is a Long while every other numeric value here is a Single, so it holds whole
    ''' numbers only and has no rounding.
    ''' </summary>
    Public Property LocationID As Long
        Get
            Return m_LocationID
        End Get
        Set(value As Long)
            m_LocationID = value
        End Set
    End Property
    Public m_LocationID As Long = -999
    Public Property Name As String
        Get
            Return Me.m_Name
        End Get
        Set(ByVal value As String)
            Me.m_Name = value
        End Set
    End Property

    ''' <summary>
    ''' Name starts as "Default", both here and again in the constructor.
    ''' </summary>
    Public m_Name As String = "Default"
    Public Property Latitude As Single
        Get
            Return Me.m_Latitude
        End Get
        Set(ByVal value As Single)
            Me.m_Latitude = value
        End Set
    End Property

    ''' <summary>
    ''' Latitude, Longitude and Altitude are independent values, and no code here relates or limits
    ''' them.
    ''' </summary>
    Public m_Latitude As Single = -999
    Public Property Longitude As Single
        Get
            Return Me.m_Longitude
        End Get
        Set(ByVal value As Single)
            Me.m_Longitude = value
        End Set
    End Property

    Public m_Longitude As Single = -999
    Public Property Altitude As Single
        Get
            Return Me.m_Altitude
        End Get
        Set(ByVal value As Single)
            Me.m_Altitude = value
        End Set
    End Property

    Public m_Altitude As Single = -999
    Public Property GroundTemp As Single
        Get
            Return Me.m_GroundTemp
        End Get
        Set(ByVal value As Single)
            Me.m_GroundTemp = value
        End Set
    End Property

    Public m_GroundTemp As Single = -999

    ''' <summary>
    ''' The warm-prefixed properties line up one-to-one with the plain ones, each with its own
    ''' field, and nothing copies values between the two sets.
    ''' </summary>
    Public Property warmGroundTemp As Single
        Get
            Return Me.m_warmGroundTemp
        End Get
        Set(ByVal value As Single)
            Me.m_warmGroundTemp = value
        End Set
    End Property

    Public m_warmGroundTemp As Single = -999
    Public Property MinDryBulb As Single
        Get
            Return Me.m_MinDryBulb
        End Get
        Set(ByVal value As Single)
            Me.m_MinDryBulb = value
        End Set
    End Property

    Public m_MinDryBulb As Single = -999
    ''' <summary>
    ''' The time values are stored apart from the temperatures they go with, so setting MinDryBulb
    ''' never changes TimeMinDryBulb, or the other way round.
    ''' </summary>
    Public Property TimeMinDryBulb As Single
        Get
            Return Me.m_TimeMinDryBulb
        End Get
        Set(ByVal value As Single)
            Me.m_TimeMinDryBulb = value
        End Set
    End Property

    Public m_TimeMinDryBulb As Single = -999
    Public Property MaxDryBulb As Single
        Get
            Return Me.m_MaxDryBulb
        End Get
        Set(ByVal value As Single)
            Me.m_MaxDryBulb = value
        End Set
    End Property

    Public m_MaxDryBulb As Single = -999
    Public Property TimeMaxDryBulb As Single
        Get
            Return Me.m_TimeMaxDryBulb
        End Get
        Set(ByVal value As Single)
            Me.m_TimeMaxDryBulb = value
        End Set
    End Property

    Public m_TimeMaxDryBulb As Single = -999
    Public Property warmMinDryBulb As Single
        Get
            Return Me.m_warmMinDryBulb
        End Get
        Set(ByVal value As Single)
            Me.m_warmMinDryBulb = value
        End Set
    End Property

    Public m_warmMinDryBulb As Single = -999
    Public Property warmTimeMinDryBulb As Single
        Get
            Return Me.m_warmTimeMinDryBulb
        End Get
        Set(ByVal value As Single)
            Me.m_warmTimeMinDryBulb = value
        End Set
    End Property

    Public m_warmTimeMinDryBulb As Single = -999
    Public Property warmMaxDryBulb As Single
        Get
            Return Me.m_warmMaxDryBulb
        End Get
        Set(ByVal value As Single)
            Me.m_warmMaxDryBulb = value
        End Set
    End Property

    Public m_warmMaxDryBulb As Single = -999
    Public Property warmTimeMaxDryBulb As Single
        Get
            Return Me.m_warmTimeMaxDryBulb
        End Get
        Set(ByVal value As Single)
            Me.m_warmTimeMaxDryBulb = value
        End Set
    End Property

    Public m_warmTimeMaxDryBulb As Single = -999
    ''' <summary>
    ''' The two solar factors and Cloudiness take any Single value, since no setter checks the
    ''' range.
    ''' </summary>
    Public Property DirectSolarFactor As Single
        Get
            Return Me.m_DirectSolarFactor
        End Get
        Set(ByVal value As Single)
            Me.m_DirectSolarFactor = value
        End Set
    End Property

    Public m_DirectSolarFactor As Single = -999
    Public Property DiffuseSolarFactor As Single
        Get
            Return Me.m_DiffuseSolarFactor
        End Get
        Set(ByVal value As Single)
            Me.m_DiffuseSolarFactor = value
        End Set
    End Property

    Public m_DiffuseSolarFactor As Single = -999
    Public Property Cloudiness As Single
        Get
            Return Me.m_Cloudiness
        End Get
        Set(ByVal value As Single)
            Me.m_Cloudiness = value
        End Set
    End Property

    Public m_Cloudiness As Single = -999

    ''' <summary>
    ''' Editable is only stored. No setter in this class reads it, so setting it to False does not
    ''' stop writes to other properties.
    ''' </summary>
    Public Property Editable As Boolean
        Get
            Return Me.m_Editable
        End Get
        Set(ByVal value As Boolean)
            Me.m_Editable = value
        End Set
    End Property

    ''' <summary>
    ''' Field initializers run before this body, so these assignments repeat the same defaults. If a
    ''' default is changed in one place only, the value assigned here wins: for example, an
    ''' initializer of 0 for m_Latitude would still end as -999 on a new instance.
    ''' </summary>
    Public Sub New()
        Me.m_LocationID = -999
        Me.m_Name = "Default"
        Me.m_Latitude = -999
        Me.m_Longitude = -999
        Me.m_Altitude = -999
        Me.m_GroundTemp = -999
        Me.m_warmGroundTemp = -999
        Me.m_MinDryBulb = -999
        Me.m_TimeMinDryBulb = -999
        Me.m_MaxDryBulb = -999
        Me.m_TimeMaxDryBulb = -999
        Me.m_warmMinDryBulb = -999
        Me.m_warmTimeMinDryBulb = -999
        Me.m_warmMaxDryBulb = -999
        Me.m_warmTimeMaxDryBulb = -999
        Me.m_DirectSolarFactor = -999
        Me.m_DiffuseSolarFactor = -999
        Me.m_Cloudiness = -999

    End Sub
End Class
