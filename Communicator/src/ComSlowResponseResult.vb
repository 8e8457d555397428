' Wraps a SlowResponseResult for COM, exposing its Success flag and its error list. Errors crosses
' the boundary as a string array. Reads copy the list with ToArray and writes build a new list
' with ToList, so later changes to either array do not reach the other side.
Imports System.Linq
Imports CommunicatorTypes

<ComClass(ComSlowResponseResult.ClassId,
    ComSlowResponseResult.InterfaceId,
    ComSlowResponseResult.EventsId)>
Public Class ComSlowResponseResult

    Public Const ClassId As String = "397eb473-fa4c-4fa4-8b66-efdbfa787f3d"
    Public Const InterfaceId As String = "836e5da6-e8b9-41bc-ac12-27e3eddafef7"
    Public Const EventsId As String = "a6a729ab-27ff-44c2-8154-e4362eb13813"

    ''' <summary>
    ''' Filled by both constructors, and every property reads it.
    ''' </summary>
    Dim _slowResponseResult As SlowResponseResult

    Public Sub New()
        'Needed for COM registration
        _slowResponseResult = New SlowResponseResult()
    End Sub

    Public Sub New(ByVal slowResponseResult As SlowResponseResult)
        _slowResponseResult = slowResponseResult
    End Sub

    Public Property Success As Boolean
        Get
            Return _slowResponseResult.Success
        End Get
        Set(value As Boolean)

        End Set
    End Property

    Public Property Errors As String()
        Get
            Return _slowResponseResult.Errors.ToArray
        End Get
        Set(value As String())
            ' A Nothing array makes ToList throw ArgumentNullException, and the existing list
            ' stays in place.
            _slowResponseResult.Errors = value.ToList
        End Set
    End Property

End Class
