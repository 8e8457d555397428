' Gathers what a COM client supplies to initialize a session: identifying strings plus five
' collections for sections, players, hand records, board analyses and movements. The collections
' are created empty with each instance, so a client can add items at once without assigning them
' first. Items are untyped: any object can go into any collection, and only the two Add methods
' name an expected item type.
Imports NLog

<ComClass(ComSessionInitializerRequest.ClassId, ComSessionInitializerRequest.InterfaceId, ComSessionInitializerRequest.EventsId)> _
Public Class ComSessionInitializerRequest

    '' These  GUIDs provide the COM identity for this class 
    '' and its COM interfaces. 
    '' If you change them, existing clients will no longer be able to 
    '' access the class. 
    Public Const ClassId As String = "72645828-5959-4c5c-927c-a8751ab8374d"
    Public Const InterfaceId As String = "8679cb81-5ec4-401c-8484-510eb9f2c372"
    Public Const EventsId As String = "8e93b333-ddaa-4479-a9f1-751d83336e87"

    Private Shared Logger As Logger = LogManager.GetCurrentClassLogger()

    Private _internalid As String
    Private _verificationCode As String
    Private _clubNumber As String
    ''' <summary>
    ''' Each collection field is initialized in its declaration, so a fresh instance never starts
    ''' with Nothing. A client that assigns its own collection through a setter replaces this one
    ''' and drops any items already added.
    ''' </summary>
    Private _sections As New Collection
    Private _players As New Collection
    Private _handrecords As New Collection
    Private _boardanalysis As New Collection
    Private _movements As New Collection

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

    Public Property sections As Collection
        Get
            sections = _sections
        End Get
        Set(value As Collection)
            _sections = value
        End Set
    End Property

    Public Property players As Collection
        Get
            players = _players
        End Get
        Set(value As Collection)
            _players = value
        End Set
    End Property

    Public Property handrecords As Collection
        Get
            handrecords = _handrecords
        End Get
        Set(value As Collection)
            _handrecords = value
        End Set
    End Property

    Public Property boardanalysis As Collection
        Get
            boardanalysis = _boardanalysis
        End Get
        Set(value As Collection)
            _boardanalysis = value
        End Set
    End Property

    Public Property movements As Collection
        Get
            movements = _movements
        End Get
        Set(value As Collection)
            _movements = value
        End Set
    End Property

    ''' <summary>
    ''' Adds through the handrecords property rather than the field, so the item lands in whichever
    ''' collection is currently assigned; if a client has set that property to Nothing, the call
    ''' throws NullReferenceException.
    ''' </summary>
    Public Sub AddHandrecord(handrecord As ComHandRecord)
        handrecords.Add(handrecord)
    End Sub

    Public Sub AddBoardAnalysis(analysis As ComBoardAnalysis)
        boardanalysis.Add(analysis)
    End Sub
End Class
