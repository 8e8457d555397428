' Exposes a SessionRetrievalResult to COM as flat values: the success flag, the result type, the
' retrieved session's internal id and name, and the errors. Each getter reads the wrapped object
' at call time, so changes made to it after wrapping show through.
Imports System.Runtime.InteropServices
Imports CommunicatorTypes

<ComClass(ComSessionRetrievalResult.ClassId, ComSessionRetrievalResult.InterfaceId, ComSessionRetrievalResult.EventsId)> _
Public Class ComSessionRetrievalResult

    '' These  GUIDs provide the COM identity for this class 
    '' and its COM interfaces. 
    '' If you change them, existing clients will no longer be able to 
    '' access the class. 
    Public Const ClassId As String = "413b063e-4241-45c4-a6cd-5338b6479722"
    Public Const InterfaceId As String = "6e6c0005-891e-47bf-b6e0-6fd6220e9972"
    Public Const EventsId As String = "b84ebf75-56ff-41d2-a6b1-20bdd9f57ad3"

    Private _retrievalResult As SessionRetrievalResult

    Public Sub New()
        MyBase.New()
        _retrievalResult = New SessionRetrievalResult()
    End Sub

    Public Sub New(retrievalResult As SessionRetrievalResult)
        _retrievalResult = retrievalResult
    End Sub

    Public Property Success() As Boolean
        Get
            Success = _retrievalResult.Success
        End Get
        Set(ByVal value As Boolean)
            ' intentionally left empty.
        End Set
    End Property

    Public ReadOnly Property ResultType As String
        Get
            ResultType = _retrievalResult.ResultType
        End Get
    End Property

    Public ReadOnly Property InternalId As String
        Get
            ' Reads through the wrapped Result, so Result must be set; when Result is Nothing,
            ' this getter throws NullReferenceException rather than returning Nothing.
            InternalId = _retrievalResult.Result.internalid
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Name = _retrievalResult.Result.name
        End Get
    End Property

    Public Property Errors() As String()
        Get
            ' ToArray hands COM a new array, so changing that array does not touch the wrapped
            ' list. The setter likewise copies the given array into a new list, and passing
            ' Nothing throws.
            Errors = _retrievalResult.Errors.ToArray
        End Get
        Set(ByVal value As String())
            _retrievalResult.Errors = value.ToList
        End Set
    End Property


End Class
