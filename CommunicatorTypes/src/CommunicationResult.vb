''' <summary>
''' Base of every result. Errors starts as an empty list, so it is never Nothing unless reassigned.
''' </summary>
Public Class CommunicationResult
    Public Property Success As Boolean
    Public Property Errors As New List(Of String)

    Public Sub New()
    End Sub
End Class
