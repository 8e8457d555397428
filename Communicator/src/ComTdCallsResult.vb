' Wraps a TdCallResult so COM clients can read and set its Success flag and its error list. Both
' properties forward to the wrapped object. Errors is exposed as a string array, copied out with
' ToArray on read and turned into a new list with ToList on write.
Imports System.Collections.Generic
Imports System.Linq
Imports CommunicatorTypes

<ComClass(ComTdCallsResult.ClassId,
    ComTdCallsResult.InterfaceId,
    ComTdCallsResult.EventsId)>
Public Class ComTdCallsResult

    Public Const ClassId As String = "8a183d8b-5ab6-47a4-b8a3-ea1e9861ec09"
    Public Const InterfaceId As String = "a8b3871b-c667-4076-a7ff-c46baf446d23"
    Public Const EventsId As String = "891ff580-e6a9-4409-87c5-5582efdd788b"

    Dim _success As Boolean
    Dim _errors As List(Of String)

    Dim _tdCallResult As TdCallResult

    ''' <summary>
    ''' Creates a new TdCallResult so an instance made through COM has an object to forward Success
    ''' and Errors to.
    ''' </summary>
    Public Sub New()
        'Needed for COM registration
        _tdCallResult = New TdCallResult()
    End Sub

    ''' <summary>
    ''' Success and Errors read and write the wrapped result, so the value passed here must be non-null.
    ''' </summary>
    Public Sub New(ByVal tdCallResult As TdCallResult)
        _tdCallResult = tdCallResult
    End Sub

    Public Property Success As Boolean
        Get
            Return _tdCallResult.Success
        End Get
        Set(value As Boolean)
            _tdCallResult.Success = value
        End Set
    End Property

    Public Property Errors() As String()
        Get
            Return _tdCallResult.Errors.ToArray()
        End Get
        Set(value As String())
            ' Assigns a new list each time, so later edits to the caller's array are not seen. A
            ' Nothing array makes ToList throw ArgumentNullException, and the existing list stays
            ' in place.
            _tdCallResult.Errors = value.ToList
        End Set
    End Property

End Class
