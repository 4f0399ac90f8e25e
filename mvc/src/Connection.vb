''' <summary>
''' The state of the hardware interface and of the chip behind it, as the model's notifications
''' report them.
''' </summary>
Public Class Connection
    Public Shared Event DeviceConnectionChanged(ByVal connected As Boolean)
    Public Shared Event InterfaceStateChanged(ByVal connected As Boolean)

    Private Shared m_deviceConnected As Boolean = False
    Private Shared m_interfaceConnected As Boolean = False

    Public Shared ReadOnly Property DeviceConnected() As Boolean
        Get
            Return m_deviceConnected
        End Get
    End Property

    Public Shared ReadOnly Property InterfaceConnected() As Boolean
        Get
            Return m_interfaceConnected
        End Get
    End Property

    Friend Shared Sub DeviceChanged(ByVal connected As Boolean)
        m_deviceConnected = connected
        RaiseEvent DeviceConnectionChanged(connected)
    End Sub

    Friend Shared Sub InterfaceChanged(ByVal connected As Boolean)
        m_interfaceConnected = connected
        RaiseEvent InterfaceStateChanged(connected)
    End Sub

    ''' <summary>
    ''' The chip's name, protocol and address, as the native library describes them.
    ''' </summary>
    Public Shared ReadOnly Property DeviceInfo() As String
        Get
            Return Parameter.ReadText(Function(str) cm_getDeviceInfo_hidden(str, 256))
        End Get
    End Property

    ''' <summary>
    ''' The interface's name and serial number, as the native library describes them.
    ''' </summary>
    Public Shared ReadOnly Property ConnectionInfo() As String
        Get
            Return Parameter.ReadText(Function(str) cm_getInterfaceInfo_hidden(str, 256))
        End Get
    End Property

    ''' <summary>
    ''' Polls the interface and the chip; a change of either is reported through the events.
    ''' </summary>
    Public Shared Function Ready() As Boolean
        Return cm_getComReady_hidden() = cm_result.Ok
    End Function
End Class
