''' <summary>
''' Read-only COM view over an IsSessionAliveResult.
''' </summary>
<ComClass(ComIsSessionAliveResult.ClassId, ComIsSessionAliveResult.InterfaceId, ComIsSessionAliveResult.EventsId)>
Public Class ComIsSessionAliveResult

    '' These  GUIDs provide the COM identity for this class 
    '' and its COM interfaces. 
    '' If you change them, existing clients will no longer be able to 
    '' access the class. 
    Public Const ClassId As String = "477d555e-052c-4750-ac80-bf1057f5d4c0"
    Public Const InterfaceId As String = "7751c11d-45a5-4f7b-afdb-5edc13c2db79"
    Public Const EventsId As String = "c1654257-5d1a-401e-99f2-541c523dcad4"

    Private _aliveResult As IsSessionAliveResult

    Public Sub New()
        MyBase.New()
        _aliveResult = New IsSessionAliveResult()
    End Sub

    Public Sub New(result As IsSessionAliveResult)
        _aliveResult = result
    End Sub

    ''' <summary>
    ''' Writes are ignored, so Success always reports the wrapped result.
    ''' </summary>
    Public Property Success As Boolean
        Get
            Success = _aliveResult.Success
        End Get
        Set(value As Boolean)
            ' intentionally left empty.
        End Set
    End Property

    ''' <summary>
    ''' Reads return a copied array. A write replaces the whole list.
    ''' </summary>
    Public Property Errors As String()
        Get
            Errors = _aliveResult.Errors.ToArray()
        End Get
        Set(value As String())
            _aliveResult.Errors = value.ToList()
        End Set
    End Property

End Class
