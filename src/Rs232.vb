' The program's serial-port class, on the framework's SerialPort. The port is polled by a timer,
' because Mono's SerialPort never raises DataReceived on Linux.
Public Class Rs232

    Public Enum EventMasks
        EV_RXCHAR = IO.Ports.SerialData.Chars
    End Enum

    Public Enum DataStopBit
        StopBit_1 = IO.Ports.StopBits.One
    End Enum

    Public Enum DataParity
        Parity_None = IO.Ports.Parity.None
    End Enum

    Public Event CommEvent(ByVal source As Rs232, ByVal Mask As EventMasks)

    ''' <summary>
    ''' Port is only a number: Open prefixes "COM", so 100 opens "COM100". Timeout is the read
    ''' timeout in milliseconds.
    ''' </summary>
    Public Port As Integer, BaudRate As Integer, DataBit As Integer, Timeout As Integer
    Public StopBit As DataStopBit, Parity As DataParity

    Private moPort As IO.Ports.SerialPort
    Private WithEvents moTimer As Timer
    Private mabtRxBuf() As Byte

    '***************************
    Public Sub Open()
        ' DataParity and DataStopBit are defined from the framework's Parity and StopBits values,
        ' so they pass straight into the constructor.
        moPort = New IO.Ports.SerialPort("COM" & Port, BaudRate, Parity, DataBit, StopBit)
        moPort.ReadTimeout = Timeout
        moPort.Open()
    End Sub

    Public Sub Close()
        moPort.Close()
    End Sub

    Public ReadOnly Property IsOpen() As Boolean
        Get
            ' The Nothing check lets this be read before Open. After an Open that threw, moPort is
            ' already set but not open, so this gives False.
            Return Not moPort Is Nothing AndAlso moPort.IsOpen
        End Get
    End Property

    Public WriteOnly Property Dtr() As Boolean
        Set(ByVal Value As Boolean)
            ' Dtr and Rts need Open first, because moPort is Nothing until then.
            moPort.DtrEnable = Value
        End Set
    End Property

    Public WriteOnly Property Rts() As Boolean
        Set(ByVal Value As Boolean)
            moPort.RtsEnable = Value
        End Set
    End Property

    ' The bytes received for the current CommEvent.
    Public ReadOnly Property InputStream() As Byte()
        Get
            ' Replaced on each tick that reads data, so handlers should read it during CommEvent.
            Return mabtRxBuf
        End Get
    End Property

    ' Called on the UI thread, so that CommEvent is raised there too.
    Public Sub EnableEvents()
        moTimer = New Timer
        moTimer.Interval = 10
        moTimer.Start()
    End Sub

    Public Sub DisableEvents()
        ' Guarded so closing works even when EnableEvents never ran.
        If Not moTimer Is Nothing Then moTimer.Stop()
    End Sub

    Private Sub moTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles moTimer.Tick
        Dim liCount As Integer = moPort.BytesToRead
        ' Empty polls return early, so CommEvent is raised only with at least one byte.
        If liCount = 0 Then Exit Sub
        ReDim mabtRxBuf(liCount - 1)
        liCount = moPort.Read(mabtRxBuf, 0, liCount)
        ' Read may return fewer bytes than BytesToRead reported. For example, with 5 available and
        ' 3 read, the buffer is trimmed to 3.
        ReDim Preserve mabtRxBuf(liCount - 1)
        RaiseEvent CommEvent(Me, EventMasks.EV_RXCHAR)
    End Sub

End Class
