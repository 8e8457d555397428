''' <summary>
''' Holds one board's per-seat analysis as plain strings so COM clients can read and write it. It
''' carries a section number and a board, then six values for each of north, east, south and west: a
''' notrump value, one value per suit, and an Hcp value. The ComClass attribute publishes the class,
''' its class interface and its events interface under the three GUID constants. Each property reads
''' or writes only its own private field. Nothing is parsed, checked or tied to another field, so
''' values come back exactly as stored and stay Nothing until assigned.
''' </summary>
<ComClass(ComBoardAnalysis.ClassId,
    ComBoardAnalysis.InterfaceId,
    ComBoardAnalysis.EventsId)>
Public Class ComBoardAnalysis

    ''' <summary>
    ''' These three GUID strings must stay fixed once clients have registered the class. Changing
    ''' any of them gives the class, its interface or its events a new COM identity, so existing
    ''' registrations and clients bound to the old ones no longer find it.
    ''' </summary>
    Public Const ClassId As String = "1438d4f8-0f4f-43eb-95a1-03e2d672e7b9"
    Public Const InterfaceId As String = "6e4d3ebe-166d-4466-9b32-8275e18ea446"
    Public Const EventsId As String = "b9682466-0ada-4569-8bd5-0ad165937379"

    ''' <summary>
    ''' Every field here is held as text. Numeric content is never checked, so whatever a client
    ''' writes is returned unchanged, even an empty string or a value that is not a number.
    ''' </summary>
    Private _sectionNumber As String

    ''' <summary>
    ''' Nothing links this value to sectionNumber or to the 24 seat values below. A client can set
    ''' them in any order, or leave some unset.
    ''' </summary>
    Private _board As String

    ''' <summary>
    ''' North's group of six sets the order that east, south and west repeat below: notrump, spades,
    ''' hearts, diamonds, clubs, then Hcp. Four seats times six values gives the 24 seat properties.
    ''' </summary>
    Private _northNotrump As String
    Private _northSpades As String
    Private _northHearts As String
    Private _northDiamonds As String
    Private _northClubs As String
    Private _northHcp As String

    ''' <summary>
    ''' East's six values are independent of north's. No total or consistency rule across the four
    ''' seats is kept.
    ''' </summary>
    Private _eastNotrump As String
    Private _eastSpades As String
    Private _eastHearts As String
    Private _eastDiamonds As String
    Private _eastClubs As String
    Private _eastHcp As String

    ''' <summary>
    ''' South's six values follow the same layout, and each is settable on its own.
    ''' </summary>
    Private _southNotrump As String
    Private _southSpades As String
    Private _southHearts As String
    Private _southDiamonds As String
    Private _southClubs As String
    Private _southHcp As String

    ''' <summary>
    ''' West's group completes the four seats, and like the others its fields default to Nothing.
    ''' </summary>
    Private _westNotrump As String
    Private _westSpades As String
    Private _westHearts As String
    Private _westDiamonds As String
    Private _westClubs As String
    Private _westHcp As String

    ''' <summary>
    ''' Sets no field, so a client that reads any property before assigning it gets Nothing back.
    ''' </summary>
    Public Sub New()
        'Needed for COM registration
    End Sub

    ''' <summary>
    ''' A plain pass-through like every property in the class. Assigning overwrites the previous
    ''' value with no check or event.
    ''' </summary>
    Public Property sectionNumber() As String
        Get
            Return _sectionNumber
        End Get
        Set(ByVal value As String)
            _sectionNumber = value
        End Set
    End Property

    Public Property board() As String
        Get
            Return _board
        End Get
        Set(ByVal value As String)
            _board = value
        End Set
    End Property

    ''' <summary>
    ''' The first of the 24 seat properties. All of them share this shape, storing the received
    ''' string without trimming or reformatting it.
    ''' </summary>
    Public Property northNotrump() As String
        Get
            Return _northNotrump
        End Get
        Set(ByVal value As String)
            _northNotrump = value
        End Set
    End Property

    Public Property northSpades() As String
        Get
            Return _northSpades
        End Get
        Set(ByVal value As String)
            _northSpades = value
        End Set
    End Property

    Public Property northHearts() As String
        Get
            Return _northHearts
        End Get
        Set(ByVal value As String)
            _northHearts = value
        End Set
    End Property

    Public Property northDiamonds() As String
        Get
            Return _northDiamonds
        End Get
        Set(ByVal value As String)
            _northDiamonds = value
        End Set
    End Property

    Public Property northClubs() As String
        Get
            Return _northClubs
        End Get
        Set(ByVal value As String)
            _northClubs = value
        End Set
    End Property

    ''' <summary>
    ''' Hcp comes last in each seat group and, like the rest, is kept as a string rather than a
    ''' number. Any caller needing arithmetic must parse it itself and handle Nothing or non-numeric
    ''' text.
    ''' </summary>
    Public Property northHcp() As String
        Get
            Return _northHcp
        End Get
        Set(ByVal value As String)
            _northHcp = value
        End Set
    End Property

    Public Property eastNotrump() As String
        Get
            Return _eastNotrump
        End Get
        Set(ByVal value As String)
            _eastNotrump = value
        End Set
    End Property

    Public Property eastSpades() As String
        Get
            Return _eastSpades
        End Get
        Set(ByVal value As String)
            _eastSpades = value
        End Set
    End Property

    Public Property eastHearts() As String
        Get
            Return _eastHearts
        End Get
        Set(ByVal value As String)
            _eastHearts = value
        End Set
    End Property

    Public Property eastDiamonds() As String
        Get
            Return _eastDiamonds
        End Get
        Set(ByVal value As String)
            _eastDiamonds = value
        End Set
    End Property

    Public Property eastClubs() As String
        Get
            Return _eastClubs
        End Get
        Set(ByVal value As String)
            _eastClubs = value
        End Set
    End Property

    Public Property eastHcp() As String
        Get
            Return _eastHcp
        End Get
        Set(ByVal value As String)
            _eastHcp = value
        End Set
    End Property

    Public Property southNotrump() As String
        Get
            Return _southNotrump
        End Get
        Set(ByVal value As String)
            _southNotrump = value
        End Set
    End Property

    Public Property southSpades() As String
        Get
            Return _southSpades
        End Get
        Set(ByVal value As String)
            _southSpades = value
        End Set
    End Property

    Public Property southHearts() As String
        Get
            Return _southHearts
        End Get
        Set(ByVal value As String)
            _southHearts = value
        End Set
    End Property

    Public Property southDiamonds() As String
        Get
            Return _southDiamonds
        End Get
        Set(ByVal value As String)
            _southDiamonds = value
        End Set
    End Property

    Public Property southClubs() As String
        Get
            Return _southClubs
        End Get
        Set(ByVal value As String)
            _southClubs = value
        End Set
    End Property

    Public Property southHcp() As String
        Get
            Return _southHcp
        End Get
        Set(ByVal value As String)
            _southHcp = value
        End Set
    End Property

    Public Property westNotrump() As String
        Get
            Return _westNotrump
        End Get
        Set(ByVal value As String)
            _westNotrump = value
        End Set
    End Property

    Public Property westSpades() As String
        Get
            Return _westSpades
        End Get
        Set(ByVal value As String)
            _westSpades = value
        End Set
    End Property

    Public Property westHearts() As String
        Get
            Return _westHearts
        End Get
        Set(ByVal value As String)
            _westHearts = value
        End Set
    End Property

    Public Property westDiamonds() As String
        Get
            Return _westDiamonds
        End Get
        Set(ByVal value As String)
            _westDiamonds = value
        End Set
    End Property

    Public Property westClubs() As String
        Get
            Return _westClubs
        End Get
        Set(ByVal value As String)
            _westClubs = value
        End Set
    End Property

    Public Property westHcp() As String
        Get
            Return _westHcp
        End Get
        Set(ByVal value As String)
            _westHcp = value
        End Set
    End Property

End Class
