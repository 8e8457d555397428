Imports System.Runtime.InteropServices
Imports CommunicatorTypes

''' <summary>
''' Read-only COM view over a SessionCreatorResult that .NET code passes in.
''' </summary>
<ComClass(ComSessionCreatorResult.ClassId, ComSessionCreatorResult.InterfaceId, ComSessionCreatorResult.EventsId)> _
Public Class ComSessionCreatorResult

    '' These  GUIDs provide the COM identity for this class 
    '' and its COM interfaces. 
    '' If you change them, existing clients will no longer be able to 
    '' access the class. 
    Public Const ClassId As String = "c8191872-f5f1-4d92-b9c4-a66039d0dc2e"
    Public Const InterfaceId As String = "a6cf1889-f4b1-4c5a-913b-1a5ee705ca3e"
    Public Const EventsId As String = "d7d54672-d9f8-4b90-a820-308ad132f801"

    Private _creatorResult As SessionCreatorResult

    ''' <summary>
    ''' COM creation needs a public parameterless constructor. An instance made this way wraps an
    ''' empty result.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        _creatorResult = New SessionCreatorResult()
    End Sub

    Public Sub New(creatorResult As SessionCreatorResult)
        _creatorResult = creatorResult
    End Sub

    ''' <summary>
    ''' Writes are ignored, so Success always reports the wrapped result.
    ''' </summary>
    Public Property Success As Boolean
        Get
            Success = _creatorResult.Success
        End Get
        Set(value As Boolean)
            ' intentionally left empty.
        End Set
    End Property

    ''' <summary>
    ''' Reads return a copied array, so changing it leaves the result alone. A write replaces the
    ''' whole list.
    ''' </summary>
    Public Property Errors As String()
        Get
            Errors = _creatorResult.Errors.ToArray()
        End Get
        Set(value As String())
            _creatorResult.Errors = value.ToList()
        End Set
    End Property


End Class
