Imports System.Runtime.InteropServices
Imports CommunicatorTypes

''' <summary>
''' Read-only COM view over a SessionInitializerResult. The parameterless constructor serves COM
''' creation and wraps an empty result.
''' </summary>
<ComClass(ComSessionInitializerResult.ClassId, ComSessionInitializerResult.InterfaceId, ComSessionInitializerResult.EventsId)> _
Public Class ComSessionInitializerResult

    '' These  GUIDs provide the COM identity for this class 
    '' and its COM interfaces. 
    '' If you change them, existing clients will no longer be able to 
    '' access the class. 
    Public Const ClassId As String = "1e559ce5-f68f-4af4-914c-b76b9779c814"
    Public Const InterfaceId As String = "322187b5-9686-46ee-9bd1-fe006c53065e"
    Public Const EventsId As String = "7759eb84-c062-4ea6-9c7e-ded61c575f4a"

    Private _initializerResult As SessionInitializerResult

    Public Sub New()
        MyBase.New()
        _initializerResult = New SessionInitializerResult()
    End Sub

    Public Sub New(initializerResult As SessionInitializerResult)
        _initializerResult = initializerResult
    End Sub

    ''' <summary>
    ''' Assignments are dropped, so Success always mirrors the wrapped result.
    ''' </summary>
    Public Property Success() As Boolean
        Get
            Success = _initializerResult.Success
        End Get
        Set(ByVal value As Boolean)
            ' intentionally left empty.
        End Set
    End Property

    ''' <summary>
    ''' A read copies the list into a new array. A write replaces the list.
    ''' </summary>
    Public Property Errors() As String()
        Get
            Errors = _initializerResult.Errors.ToArray()
        End Get
        Set(ByVal value As String())
            _initializerResult.Errors = value.ToList()
        End Set
    End Property


End Class
