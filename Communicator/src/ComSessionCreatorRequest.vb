''' <summary>
''' Holds the text fields a COM client sets to describe a new session: identifying values, a display
''' name, when it starts and a version string. Every property only stores or returns its backing
''' field, so no value is checked, trimmed or converted here.
''' </summary>
<ComClass(ComSessionCreatorRequest.ClassId, ComSessionCreatorRequest.InterfaceId, ComSessionCreatorRequest.EventsId)> _
Public Class ComSessionCreatorRequest

    '' These  GUIDs provide the COM identity for this class 
    '' and its COM interfaces. 
    '' If you change them, existing clients will no longer be able to 
    '' access the class. 
    Public Const ClassId As String = "dd3481fb-843f-4fca-8385-a7dbb865e61f"
    Public Const InterfaceId As String = "c8254f13-2221-44b8-8378-73fea4dfdae1"
    Public Const EventsId As String = "d60724c2-7da4-4467-92a8-1a28cc1cb463"

    Private _internalid As String
    Private _verificationCode As String
    Private _clubNumber As String
    Private _name As String
    ''' <summary>
    ''' Start date and start time are kept as two separate strings, and nothing in this class parses
    ''' or validates them.
    ''' </summary>
    Private _startDate As String
    Private _startTime As String
    Private _bcsVersion As String

    Public Property internalid As String
        Get
            internalid = _internalid
        End Get
        Set(value As String)
            _internalid = value
        End Set
    End Property

    Public Property verificationCode As String
        Get
            verificationCode = _verificationCode
        End Get
        Set(value As String)
            _verificationCode = value
        End Set
    End Property

    Public Property clubNumber As String
        Get
            clubNumber = _clubNumber
        End Get
        Set(value As String)
            _clubNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Assigning to the property name inside the getter sets its return value in Visual Basic, the
    ''' same as Return _name.
    ''' </summary>
    Public Property name() As String
        Get
            name = _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Property startDate As String
        Get
            startDate = _startDate
        End Get
        Set(value As String)
            _startDate = value
        End Set
    End Property

    Public Property startTime As String
        Get
            startTime = _startTime
        End Get
        Set(value As String)
            _startTime = value
        End Set
    End Property

    ''' <summary>
    ''' The public name bcsversion differs in case from its field _bcsVersion.
    ''' </summary>
    Public Property bcsversion As String
        Get
            bcsversion = _bcsVersion
        End Get
        Set(value As String)
            _bcsVersion = value
        End Set
    End Property
End Class
