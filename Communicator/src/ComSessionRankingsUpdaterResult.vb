Imports System.Runtime.InteropServices
Imports CommunicatorTypes

''' <summary>
''' Read-only COM view over a SessionRankingsUpdaterResult. When created through the parameterless
''' constructor, it wraps an empty result.
''' </summary>
<ComClass(ComSessionRankingsUpdaterResult.ClassId, ComSessionRankingsUpdaterResult.InterfaceId, ComSessionRankingsUpdaterResult.EventsId)> _
Public Class ComSessionRankingsUpdaterResult

    '' These  GUIDs provide the COM identity for this class 
    '' and its COM interfaces. 
    '' If you change them, existing clients will no longer be able to 
    '' access the class. 
    Public Const ClassId As String = "a680fa4b-8be5-45d3-a9ea-a0355abb7507"
    Public Const InterfaceId As String = "fa2c834b-5a23-4410-9bad-55b05cdba7c2"
    Public Const EventsId As String = "00c497e9-9430-4695-9de3-5eb9bdd93477"

    Private _sessionRankingsUpdaterResult As SessionRankingsUpdaterResult

    Public Sub New()
        MyBase.New()
        _sessionRankingsUpdaterResult = New SessionRankingsUpdaterResult()
    End Sub

    Public Sub New(SessionRankingsUpdaterResult As SessionRankingsUpdaterResult)
        _sessionRankingsUpdaterResult = SessionRankingsUpdaterResult
    End Sub

    ''' <summary>
    ''' Setting this has no effect. The wrapped result decides the value.
    ''' </summary>
    Public Property Success() As Boolean
        Get
            Success = _sessionRankingsUpdaterResult.Success
        End Get
        Set(ByVal value As Boolean)
            ' intentionally left empty.
        End Set
    End Property

    ''' <summary>
    ''' A read returns a fresh array each call. A write replaces the error list wholesale.
    ''' </summary>
    Public Property Errors() As String()
        Get
            Errors = _sessionRankingsUpdaterResult.Errors.ToArray
        End Get
        Set(ByVal value As String())
            _sessionRankingsUpdaterResult.Errors = value.ToList
        End Set
    End Property


End Class
