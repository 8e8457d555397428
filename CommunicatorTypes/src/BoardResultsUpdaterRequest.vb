Public Class BoardResultsUpdaterRequest
    Inherits SessionCommunicationRequest
    Public Property verificationCode As String
    Public Property clubNumber As String
    ''' <summary>
    ''' Holds boardresult items, or BoardPercentage items when board percentages are sent.
    ''' </summary>
    Public Property boardresults As New Collection
End Class
