''' <summary>
''' Carries one result row across COM: section, pair number, direction, board, result and an
''' unusualScore value, all kept as strings. The ComClass attribute publishes the properties under
''' the three fixed GUIDs. Each property simply reads or writes its private field, with no
''' validation and no link between fields.
''' </summary>
<ComClass(ComBoardPercentage.ClassId,
    ComBoardPercentage.InterfaceId,
    ComBoardPercentage.EventsId)>
Public Class ComBoardPercentage

    Public Const ClassId As String = "8759b648-c929-4ef0-8b76-0da983a7a3de"
    Public Const InterfaceId As String = "159df3c6-1439-45b1-99b8-7204f1ee6d5c"
    Public Const EventsId As String = "422e8dbd-25a9-4e95-b5c1-634265529934"

    ''' <summary>
    ''' Dim at class level makes these fields Private, just like the explicitly Private fields in
    ''' the other classes here.
    ''' </summary>
    Dim _sectionNumber As String

    Dim _pairNumber As String
    Dim _direction As String
    Dim _board As String
    Dim _result As String
    Dim _unusualScore As String

    ''' <summary>
    ''' Sets nothing, so each property returns Nothing until a client assigns it.
    ''' </summary>
    Public Sub New()
        'Needed for COM registration
    End Sub

    Public Property sectionNumber As String
        Get
            Return _sectionNumber
        End Get
        Set(ByVal value As String)
            _sectionNumber = value
        End Set
    End Property

    Public Property pairNumber As String
        Get
            Return _pairNumber
        End Get
        Set(ByVal value As String)
            _pairNumber = value
        End Set
    End Property

    Public Property direction As String
        Get
            Return _direction
        End Get
        Set(ByVal value As String)
            _direction = value
        End Set
    End Property

    Public Property board As String
        Get
            Return _board
        End Get
        Set(ByVal value As String)
            _board = value
        End Set
    End Property

    Public Property result As String
        Get
            Return _result
        End Get
        Set(ByVal value As String)
            _result = value
        End Set
    End Property

    ''' <summary>
    ''' Stored separately from result, and nothing here requires that only one of the two be filled.
    ''' </summary>
    Public Property unusualScore As String
        Get
            Return _unusualScore
        End Get
        Set(ByVal value As String)
            _unusualScore = value
        End Set
    End Property

End Class
