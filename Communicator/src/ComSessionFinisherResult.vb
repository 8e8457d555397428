Imports System.Runtime.InteropServices
Imports CommunicatorTypes

''' <summary>
''' Read-only COM view over a SessionFinisherResult. The parameterless constructor exists for COM
''' creation and wraps an empty result.
''' </summary>
<ComClass(ComSessionFinisherResult.ClassId, ComSessionFinisherResult.InterfaceId, ComSessionFinisherResult.EventsId)> _
Public Class ComSessionFinisherResult

    '' These  GUIDs provide the COM identity for this class 
    '' and its COM interfaces. 
    '' If you change them, existing clients will no longer be able to 
    '' access the class. 
    Public Const ClassId As String = "07f4297f-0e8a-4787-b5e4-56bcc50a13e0"
    Public Const InterfaceId As String = "8321cc55-1875-4f2c-bac0-3b87031d6a3f"
    Public Const EventsId As String = "2084c877-80ac-43b1-8bfd-c4c1ac8827e4"

    Private _finisherResult As SessionFinisherResult

    Public Sub New()
        MyBase.New()
        _finisherResult = New SessionFinisherResult()
    End Sub

    Public Sub New(finisherResult As SessionFinisherResult)
        _finisherResult = finisherResult
    End Sub

    ''' <summary>
    ''' Writes are ignored. The value always comes from the wrapped result.
    ''' </summary>
    Public Property Success() As Boolean
        Get
            Success = _finisherResult.Success
        End Get
        Set(ByVal value As Boolean)
            ' intentionally left empty.
        End Set
    End Property

    ''' <summary>
    ''' A read hands back a copy. A write swaps in a new list built from the array.
    ''' </summary>
    Public Property Errors() As String()
        Get
            Errors = _finisherResult.Errors.ToArray()
        End Get
        Set(ByVal value As String())
            _finisherResult.Errors = value.ToList()
        End Set
    End Property


End Class
