''' <summary>
''' Holds the verification code and club number a COM client sets before asking whether a session is
''' still alive; each property only stores and returns its field, so Nothing or empty text passes
''' unchanged.
''' </summary>
<ComClass(ComIsSessionAliveRequest.ClassId, ComIsSessionAliveRequest.InterfaceId, ComIsSessionAliveRequest.EventsId)>
Public Class ComIsSessionAliveRequest

    ''' <summary>
    ''' The ComClass attribute uses these fixed GUIDs as the COM class, interface and events
    ''' identity, so clients registered against them depend on them staying the same.
    ''' </summary>
    Public Const ClassId As String = "8cf334f2-eb7c-494d-b710-22345642efa5"
    Public Const InterfaceId As String = "28ced982-5265-4527-a5a0-e06905db2601"
    Public Const EventsId As String = "44badc87-e852-4621-9108-12dca80a84cb"

    Private _verificationCode As String
    Private _clubNumber As String

    Public Property verificationCode As String
        Get
            verificationCode = _verificationCode
        End Get
        Set(value As String)
            _verificationCode = value
        End Set
    End Property

    Public Property clubNumber As String
        Get
            clubNumber = _clubNumber
        End Get
        Set(value As String)
            _clubNumber = value
        End Set
    End Property

End Class
