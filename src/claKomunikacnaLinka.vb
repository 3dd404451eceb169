' Wraps one communication line (a serial port, an outgoing TCP client, a TCP listener, an accepted
' server-side socket, or an HTTP address) behind one set of send and receive calls. The
' constructor chosen fixes the line type, and each send or read first opens the line lazily
' through OtvorLinkuAkNieJe, retrying once if the operation throws. A listener runs a background
' thread that accepts sockets, wraps each one in a child instance that points back to it, and
' hands the child to a callback on the thread pool. One lock object guards the stop flag, the
' client list and shared properties, and ZastavLinku sets the stop flag so later sends and reads
' return without doing anything. Traffic can be logged as raw bytes into per-day files under a
' DEBUG folder, and child sockets write into their parent listener's log.
Imports System.Threading
Imports System.Threading.Thread
Imports System.IO
Imports System.IO.Ports
Imports System.Net
Imports System.Net.Sockets
Imports System.Diagnostics
Imports System.Text


''' <summary>
''' Disposing an instance stops its line and, for a listener, every child line it accepted.
''' </summary>
Public Class claKomunikacnaLinka
    Implements IDisposable

    ''' <summary>
    ''' Created only by the COM constructor; LinkaJeOtvorenaFlag and the Rs232 properties test for
    ''' its presence, and ZastavLinku sets it to Nothing.
    ''' </summary>
    Private mvarSerialPort As SerialPort

    ''' <summary>
    ''' Raised from the PromptLinky setter while the lock is held, so handlers run on the sending
    ''' thread inside that lock.
    ''' </summary>
    Public Event PromptLinkyBolZmeneny(ByVal kl As claKomunikacnaLinka, ByVal txt As String)
    Private mvarRemoteHostAleboIpAdresa As String
    Private mvarRemoteTcpPort As UInt16
    Private mvarListener As TcpListener
    Private mvarListeningThread As Thread
    ''' <summary>
    ''' Accepted child lines. The list is created when the listener starts and set to Nothing by
    ''' ZastavLinku, so code reading it must allow for Nothing.
    ''' </summary>
    Private mvarListenerPripojeniKlienti As List(Of claKomunikacnaLinka)
    Private mvarListenerBoloPrihlasenieFunc As ListenerBoloPrihlasenieFunc
    Private mvarListenerTcpPort As UInt16
    Private mvarSocket As Socket
    ''' <summary>
    ''' Set only for accepted sockets; debug writes from such a line are forwarded to this
    ''' listener's log file.
    ''' </summary>
    Private mvarNadriadenyListener As claKomunikacnaLinka
    Private mvarSynclockObject As Object = New Object
    ''' <summary>
    ''' Set by ZastavLinku and cleared only when a listener callback is assigned again. While it is
    ''' True, sends return False, reads return empty arrays and the open step does nothing.
    ''' </summary>
    Private mvarFlagZastavitLinku As Boolean = False
    Private mvarPozadovanyTypKomunikacie As E_PozadovanyTypKomunikacie = E_PozadovanyTypKomunikacie.Nic
    ''' <summary>
    ''' An empty name means this instance has no log file of its own.
    ''' </summary>
    Private mvarDebugFileName As String = ""
    Private mvarMinOdozvaLinkySec As Single = 0
    Private mvarDebugPoslednyZapisanyZnakBolLf As Boolean = True


    ''' <summary>
    ''' Invoked on a thread-pool thread once for each accepted connection, after the child line has
    ''' been added to the listener's client list.
    ''' </summary>
    Public Delegate Sub ListenerBoloPrihlasenieFunc(ByVal vytvorenaKomunikacnaLinka As claKomunikacnaLinka)

    Public Enum E_PozadovanyTypKomunikacie
        Nic
        Rs232
        TcpIpClient                 'dohoduje sa na prichodzej komunikacii (aktivna strana)
        TcpIpSocket                 'objekt na nazvej strane pri vytvarani spojenia, nevykonava ziadne dohadovacie pokusy
        TcpIpListener               'pocuva na identifikovanom porte a vytvara dokedy nezastavime SocketeTCPmi
        HttpClient
    End Enum

    Public ReadOnly Property PozadovanyTypKomunikacie() As E_PozadovanyTypKomunikacie
        Get
            Return mvarPozadovanyTypKomunikacie
        End Get
    End Property

    Public Property DebugFileName() As String
        Get
            Return mvarDebugFileName
        End Get
        Set(ByVal Value As String)
            mvarDebugFileName = Value

            If Not String.IsNullOrEmpty(mvarDebugFileName) Then mvarDebugFileName = mvarDebugFileName.Replace(":", "")
            If Not String.IsNullOrEmpty(mvarDebugFileName) Then mvarDebugFileName = mvarDebugFileName.Replace("\", "")
            If Not String.IsNullOrEmpty(mvarDebugFileName) Then mvarDebugFileName = mvarDebugFileName.Replace("/", "")
            If Not String.IsNullOrEmpty(mvarDebugFileName) Then mvarDebugFileName = mvarDebugFileName.Replace(".", "_")
            If Not String.IsNullOrEmpty(mvarDebugFileName) Then mvarDebugFileName = mvarDebugFileName.Replace("""", "")
            If Not String.IsNullOrEmpty(mvarDebugFileName) Then mvarDebugFileName = mvarDebugFileName.Replace("'", "")
        End Set
    End Property

    ''' <summary>
    ''' A name starting with "com" in any case sets up a serial line at 9600 baud, 8 data bits, no
    ''' parity, one stop bit and no handshake. A name starting with "http" only stores the URI, and
    ''' any other name throws ArgumentException. Nothing is opened here.
    ''' </summary>
    Public Sub New(ByVal comPortName As String)
        If comPortName.StartsWith("com", StringComparison.OrdinalIgnoreCase) Then
            mvarSerialPort = New SerialPort
            With mvarSerialPort
                .BaudRate = 9600
                .DataBits = 8
                .DtrEnable = False
                .Encoding = Encoding.Default
                .Handshake = Handshake.None
                .NewLine = vbCrLf
                .Parity = Parity.None
                .PortName = comPortName
                .ReadBufferSize = 10000
                .ReadTimeout = 0
                .RtsEnable = False
                .Site = Nothing
                .StopBits = StopBits.One
                .WriteBufferSize = 10000
                .WriteTimeout = 10000
            End With
            mvarPozadovanyTypKomunikacie = E_PozadovanyTypKomunikacie.Rs232
            ' Example: "COM3" gives the log name "Serial-COM3".
            DebugFileName = "Serial-" & comPortName
        ElseIf comPortName.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then
            mvarPozadovanyTypKomunikacie = E_PozadovanyTypKomunikacie.HttpClient
            ' New Uri throws for a malformed address, so a bad URL fails in the constructor rather
            ' than on first use.
            HttpUri = New Uri(comPortName)
            Dim rozp$
            rozp = comPortName.Replace("\", "_")
            rozp = rozp.Replace(".", "_")
            DebugFileName = "Url-" & rozp
        Else
            Throw New ArgumentException()
        End If
    End Sub

    Public Sub New(ByVal hostAleboIpAdresa As String, ByVal tcpPort As UInt16)
        mvarRemoteHostAleboIpAdresa = hostAleboIpAdresa
        mvarRemoteTcpPort = tcpPort

        mvarPozadovanyTypKomunikacie = E_PozadovanyTypKomunikacie.TcpIpClient
        DebugFileName = "TCP-" & hostAleboIpAdresa & "-" & tcpPort
    End Sub

    ''' <summary>
    ''' Starts listening at once through ListenerSetCallbackFunction when callBackFunc is not
    ''' Nothing; with Nothing the instance is a listener that accepts nothing.
    ''' </summary>
    Public Sub New(ByVal listenPort As UInt16, ByVal callBackFunc As ListenerBoloPrihlasenieFunc)
        mvarPozadovanyTypKomunikacie = E_PozadovanyTypKomunikacie.TcpIpListener
        mvarListenerTcpPort = listenPort
        DebugFileName = "Listener-" & listenPort
        ListenerSetCallbackFunction(callBackFunc)
    End Sub

    ''' <summary>
    ''' Restarts the listener. A running one is stopped first, which also disposes its clients; then
    ''' the stop flag is cleared and a new TcpListener on all local addresses, a fresh client list
    ''' and the accept thread are created. Passing Nothing leaves it stopped. If startup fails, for
    ''' example because the port is taken, everything is stopped again and the exception is
    ''' rethrown.
    ''' </summary>
    Public Sub ListenerSetCallbackFunction(ByVal callBackFunc As ListenerBoloPrihlasenieFunc)
        If mvarPozadovanyTypKomunikacie <> E_PozadovanyTypKomunikacie.TcpIpListener Then Throw New Exception("Callback function can be set only for Listener")
        If Not IsNothing(mvarListener) Then ZastavLinku()

        ' Must be cleared before the thread starts, otherwise the accept loop would exit after its
        ' first connection.
        mvarFlagZastavitLinku = False
        mvarListenerBoloPrihlasenieFunc = callBackFunc
        If Not IsNothing(callBackFunc) Then
            Try
                mvarListener = New TcpListener(IPAddress.Any, TcpServerListenerTcpPort)
                mvarListener.Start()
                mvarListenerPripojeniKlienti = New List(Of claKomunikacnaLinka)
                mvarListeningThread = New Thread(AddressOf ListeningThreadFunc)
                mvarListeningThread.Start()
            Catch ex As Exception
                ZastavLinku()
                Throw ex
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Used by the accept thread; the parent must be a listener or ArgumentException is thrown. The
    ''' debug flag is copied once at creation, and the empty DebugFileName sends this line's log
    ''' writes to the parent's file.
    ''' </summary>
    Public Sub New(ByVal sck As Socket, ByVal nadriadenyListener As claKomunikacnaLinka)
        If IsNothing(nadriadenyListener) Then Throw New ArgumentException
        If nadriadenyListener.PozadovanyTypKomunikacie <> E_PozadovanyTypKomunikacie.TcpIpListener Then Throw New ArgumentException()

        mvarPozadovanyTypKomunikacie = E_PozadovanyTypKomunikacie.TcpIpSocket
        mvarNadriadenyListener = nadriadenyListener
        mvarSocket = sck
        DebugovatKomunikaciuFlag = nadriadenyListener.DebugovatKomunikaciuFlag
        DebugFileName = ""
    End Sub

    Public Property MinOdozvaLinkySec() As Single
        Get
            Return mvarMinOdozvaLinkySec
        End Get
        Set(ByVal Value As Single)
            mvarMinOdozvaLinkySec = Value
        End Set
    End Property

    ''' <summary>
    ''' For non-serial lines the getter returns 0 and the setter is ignored; the other Rs232
    ''' properties follow the same pattern and return False or "".
    ''' </summary>
    Public Property Rs232BaudRate() As Integer
        Get
            If IsNothing(mvarSerialPort) Then Return 0
            Return mvarSerialPort.BaudRate
        End Get
        Set(ByVal value As Integer)
            If IsNothing(mvarSerialPort) Then Exit Property
            If (mvarSerialPort.BaudRate <> value) Then mvarSerialPort.BaudRate = value
        End Set
    End Property

    Public ReadOnly Property Rs232CTSStatus() As Boolean
        Get
            If IsNothing(mvarSerialPort) Then Return False
            Return mvarSerialPort.CtsHolding
        End Get
    End Property

    Public ReadOnly Property Rs232DSRStatus() As Boolean
        Get
            If IsNothing(mvarSerialPort) Then Return False
            Return mvarSerialPort.DsrHolding
        End Get
    End Property

    Public Property Rs232DtrControl() As Boolean
        Get
            If IsNothing(mvarSerialPort) Then Return False
            Return mvarSerialPort.DtrEnable
        End Get

        Set(ByVal value As Boolean)
            If IsNothing(mvarSerialPort) Then Exit Property
            If (mvarSerialPort.DtrEnable <> value) Then mvarSerialPort.DtrEnable = value
        End Set
    End Property

    Public Property Rs232RtsControl() As Boolean
        Get
            If IsNothing(mvarSerialPort) Then Return False
            Return mvarSerialPort.RtsEnable
        End Get
        Set(ByVal value As Boolean)
            If IsNothing(mvarSerialPort) Then Exit Property
            If (mvarSerialPort.RtsEnable <> value) Then mvarSerialPort.RtsEnable = value
        End Set
    End Property

    Public ReadOnly Property Rs232PortNameLower() As String
        Get
            If IsNothing(mvarSerialPort) Then Return ""
            Return mvarSerialPort.PortName.ToLower
        End Get
    End Property

    Public ReadOnly Property TcpKlientRemoteHostAleboIpAdresa() As String
        Get
            Return mvarRemoteHostAleboIpAdresa
        End Get
    End Property

    Public ReadOnly Property TcpKlientRemoteTcpPort() As UInt16
        Get
            Return mvarRemoteTcpPort
        End Get
    End Property

    Public ReadOnly Property TcpServerListenerTcpPort() As UInt16
        Get
            Return mvarListenerTcpPort
        End Get
    End Property

    Public Property HttpUri() As Uri
        Get
            Return _HttpUri
        End Get
        Set(ByVal value As Uri)
            _HttpUri = value
        End Set
    End Property
    Dim _HttpUri As Uri

    Private mvarDebugovatKomunikaciuFlag As Boolean
    ''' <summary>
    ''' Locked because the accept thread reads it when it creates child lines, while other threads
    ''' may change it.
    ''' </summary>
    Public Property DebugovatKomunikaciuFlag() As Boolean
        Get
            SyncLock mvarSynclockObject
                Return mvarDebugovatKomunikaciuFlag
            End SyncLock
        End Get
        Set(ByVal Value As Boolean)
            SyncLock mvarSynclockObject
                mvarDebugovatKomunikaciuFlag = Value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Blocks in AcceptSocket and wraps each socket in a child line. Under the lock it disposes and
    ''' removes children that are no longer open before adding the new one, so the client list is
    ''' pruned only when a connection arrives. The callback is queued to the thread pool so a slow
    ''' handler does not delay the next accept. Exceptions are swallowed, including the one
    ''' AcceptSocket throws when ZastavLinku stops the listener.
    ''' </summary>
    Private Sub ListeningThreadFunc()
        While True
            Try
                Dim s As Socket = mvarListener.AcceptSocket
                Dim kl As New claKomunikacnaLinka(s, Me)
                Dim cakajuceOnStartZaver As List(Of claKomunikacnaLinka)
                SyncLock mvarSynclockObject
                    ' The child just accepted is not in the list yet, so this filter cannot prune
                    ' it.
                    cakajuceOnStartZaver = (From ii In mvarListenerPripojeniKlienti Where Not ii.LinkaJeOtvorenaFlag Select ii).ToList
                    For Each iKlient In cakajuceOnStartZaver
                        ListenerZastavKlient(iKlient)
                    Next
                    mvarListenerPripojeniKlienti.Add(kl)
                End SyncLock
                ThreadPool.QueueUserWorkItem(AddressOf ListenClientBolaVytvorenaKomunikacnaLinka, kl)
            Catch ex As Exception
            End Try
            SyncLock mvarSynclockObject
                ' Checked only after AcceptSocket returns or throws, so the loop ends once the
                ' listener has been stopped or another connection has arrived.
                If mvarFlagZastavitLinku Then Exit While
            End SyncLock
        End While
    End Sub

    ''' <summary>
    ''' Exceptions from the user callback are swallowed so they cannot end the process from a
    ''' thread-pool worker.
    ''' </summary>
    Private Sub ListenClientBolaVytvorenaKomunikacnaLinka(ByVal cc As Object)
        Try
            Dim cKl As claKomunikacnaLinka = cc
            If Not IsNothing(mvarListenerBoloPrihlasenieFunc) Then mvarListenerBoloPrihlasenieFunc.Invoke(cKl)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns a copy so callers can iterate while the accept thread adds or removes entries.
    ''' </summary>
    Public Function ListenerZoznamVytvorenychKlientov() As List(Of claKomunikacnaLinka)
        SyncLock mvarSynclockObject
            Return mvarListenerPripojeniKlienti.ToList
        End SyncLock
    End Function

    ''' <summary>
    ''' Disposing the child closes its socket; Remove does nothing if the child is already absent
    ''' from the list.
    ''' </summary>
    Public Sub ListenerZastavKlient(ByVal kl As claKomunikacnaLinka)
        SyncLock mvarSynclockObject
            kl.Dispose()
            If Not IsNothing(mvarListenerPripojeniKlienti) Then mvarListenerPripojeniKlienti.Remove(kl)
        End SyncLock
    End Sub

    ''' <summary>
    ''' The serial port is checked first, then the socket; listener and HTTP lines, and a client
    ''' line that is not yet connected, return False.
    ''' </summary>
    Public Function LinkaJeOtvorenaFlag() As Boolean
        SyncLock mvarSynclockObject
            If Not IsNothing(mvarSerialPort) Then Return mvarSerialPort.IsOpen
            If Not IsNothing(mvarSocket) Then Return mvarSocket.Connected
        End SyncLock
        Return False
    End Function

    ''' <summary>
    ''' Makes the line usable according to its type: opens the serial port, checks that an accepted
    ''' socket is still connected, or, for a TCP client, discards a dead socket and reconnects. HTTP
    ''' and listener lines need nothing here. Errors are written to the debug log and rethrown so
    ''' the caller's single retry sees them.
    ''' </summary>
    Private Sub OtvorLinkuAkNieJe()
        SyncLock mvarSynclockObject
            If mvarFlagZastavitLinku Then Exit Sub
        End SyncLock
        Try

            Select Case mvarPozadovanyTypKomunikacie
                Case E_PozadovanyTypKomunikacie.Rs232
                    ' Open throws if the port is missing or held elsewhere; the caller catches
                    ' that and tries once more.
                    If mvarSerialPort.IsOpen Then Exit Sub
                    mvarSerialPort.Open()
                    Exit Sub


                Case E_PozadovanyTypKomunikacie.TcpIpSocket
                    If IsNothing(mvarSocket) Then Throw New Exception(Preloz("TCP port must be created by parent object"))
                    ' A connected accepted socket jumps to the final label. An accepted socket
                    ' cannot be reconnected from this side, so a disconnected one throws.
                    If mvarSocket.Connected Then GoTo Koniec
                    Throw New Exception(Preloz("TCP port must be created by parent object"))


                Case E_PozadovanyTypKomunikacie.HttpClient
                    Exit Sub


                Case E_PozadovanyTypKomunikacie.TcpIpClient
                    If Not IsNothing(mvarSocket) Then
                        If mvarSocket.Connected Then Exit Sub
                        mvarSocket.Close()
                    End If

                    ' BeginConnect starts the connection asynchronously; the callback does
                    ' nothing, and the loop below detects completion by polling Connected.
                    mvarSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
                    mvarSocket.BeginConnect(mvarRemoteHostAleboIpAdresa, mvarRemoteTcpPort, AddressOf SocketConnectCallback, Nothing)

                    Dim myStopWatch As New Stopwatch
                    myStopWatch.Start()

                    ' Polls every 50 ms for up to 10 seconds, about 200 checks, and also watches
                    ' the stop flag so ZastavLinku on another thread can cancel the wait. On
                    ' timeout the socket is closed and dropped so the next call starts afresh.
                    While myStopWatch.ElapsedMilliseconds < 10000

                        If mvarSocket.Connected Then Exit Sub

                        SyncLock mvarSynclockObject
                            If mvarFlagZastavitLinku Then
                                mvarSocket.Close()
                                mvarSocket = Nothing
                                Exit Sub
                            End If
                        End SyncLock

                        System.Threading.Thread.Sleep(50)
                    End While

                    mvarSocket.Close()
                    mvarSocket = Nothing
                    Throw New Exception(Preloz("It was not possible to make TCP connection") & " " & mvarRemoteHostAleboIpAdresa & ":" & mvarRemoteTcpPort)


                Case E_PozadovanyTypKomunikacie.TcpIpListener
                    Exit Sub
            End Select
        Catch ex As Exception
            DebugLogZapis(ex.Message, True)
            Throw ex
        End Try
Koniec:
    End Sub

    Private Sub SocketConnectCallback(ByVal ar As IAsyncResult)
    End Sub

    ''' <summary>
    ''' Sets the stop flag first so concurrent send, read and open calls give up, then closes the
    ''' serial port, socket and listener. The lock is released before Join because the accept thread
    ''' takes the same lock to check the flag. Stopping the listener makes the blocked AcceptSocket
    ''' throw, so the thread can exit. Each resource is set to Nothing, so a repeated call skips it.
    ''' </summary>
    Private Sub ZastavLinku()
        DebugLogZapis("Ziadost o ukoncenie linky", True)
        SyncLock mvarSynclockObject
            mvarFlagZastavitLinku = True
        End SyncLock
        Try
            If Not IsNothing(mvarSerialPort) Then
                mvarSerialPort.Close()
                mvarSerialPort = Nothing
            End If
            If Not IsNothing(mvarSocket) Then
                mvarSocket.Close()
                mvarSocket = Nothing
            End If
            If Not IsNothing(mvarListener) Then
                mvarListener.Stop()
                mvarListener = Nothing
            End If
            If Not IsNothing(mvarListeningThread) Then
                mvarListeningThread.Interrupt() 'thread zobudime z jej spania aby sa mohla ukoncit
                mvarListeningThread.Join()
                mvarListeningThread = Nothing
            End If
            ' Accepted children are disposed here as well, so stopping a listener also closes all
            ' its client sockets.
            If Not IsNothing(mvarListenerPripojeniKlienti) Then
                For Each kl In mvarListenerPripojeniKlienti
                    kl.Dispose()
                Next
                mvarListenerPripojeniKlienti.Clear()
                mvarListenerPripojeniKlienti = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Appends raw bytes to a per-day file when debugging is on; a child with no file name forwards
    ''' to its listener, which then applies its own debug flag. The path is app
    ''' folder\DEBUG\DEBUG_name\DEBUG_name_yyyy\DEBUG_name_yyyyMM\DEBUG_name_yyyyMMdd.log, and each
    ''' folder is created when missing. Errors are ignored so logging does not interrupt
    ''' communication.
    ''' </summary>
    Public Sub DebugLogZapis(ByVal bytes() As Byte)
        On Error Resume Next
        If Not DebugovatKomunikaciuFlag Then Exit Sub
        If bytes.Length = 0 Then Exit Sub 'nic
        If String.IsNullOrEmpty(DebugFileName) Then
            If IsNothing(mvarNadriadenyListener) Then Exit Sub 'nie je kam zapisovat
            mvarNadriadenyListener.DebugLogZapis(bytes)
            Exit Sub
        End If

        ' The lock serialises appends from different threads to the same file.
        SyncLock mvarSynclockObject
            Dim nn As DateTime = Now
            Dim dir$

            dir = My.Application.Info.DirectoryPath
            If Not dir.EndsWith("\") Then dir &= "\"
            dir &= "DEBUG"
            If Not My.Computer.FileSystem.DirectoryExists(dir) Then My.Computer.FileSystem.CreateDirectory(dir)
            dir &= "\"
            dir &= "DEBUG_" & DebugFileName
            If Not My.Computer.FileSystem.DirectoryExists(dir) Then My.Computer.FileSystem.CreateDirectory(dir)
            dir &= "\"
            dir &= "DEBUG_" & DebugFileName & "_" & nn.ToString("yyyy")
            If Not My.Computer.FileSystem.DirectoryExists(dir) Then My.Computer.FileSystem.CreateDirectory(dir)
            dir &= "\"
            dir &= "DEBUG_" & DebugFileName & "_" & nn.ToString("yyyyMM")
            If Not My.Computer.FileSystem.DirectoryExists(dir) Then My.Computer.FileSystem.CreateDirectory(dir)
            dir = dir & "\" & "DEBUG_" & DebugFileName & "_" & nn.ToString("yyyyMMdd") & ".log"
            My.Computer.FileSystem.WriteAllBytes(dir, bytes, True)
            ' Records whether the last byte written was a line feed (10).
            mvarDebugPoslednyZapisanyZnakBolLf = bytes(bytes.Length - 1) = 10
        End SyncLock
    End Sub

    ''' <summary>
    ''' With the flag set, the text gets an HH:mm:ss time and a tab in front and CRLF after it; it
    ''' is encoded with the system default code page, as CommOutput does.
    ''' </summary>
    Public Sub DebugLogZapis(ByVal str As String, ByVal pridatDatumCasAjCrLf As Boolean)
        If pridatDatumCasAjCrLf Then
            str = Now.ToString("HH:mm:ss") & vbTab & str & vbCrLf
        End If
        Dim arr() As Byte = Encoding.Default.GetBytes(str.ToCharArray)
        DebugLogZapis(arr)
    End Sub

    Private mvarPromptLinky As String

    Public Property PromptLinky() As String
        Get
            SyncLock mvarSynclockObject
                Return mvarPromptLinky
            End SyncLock
        End Get
        Set(ByVal value As String)
            SyncLock mvarSynclockObject
                ' VB string comparison treats Nothing and "" as equal, so a change between them
                ' raises no event.
                If mvarPromptLinky <> value Then
                    mvarPromptLinky = value
                    RaiseEvent PromptLinkyBolZmeneny(Me, value)
                End If
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Stores the prompt text, opens the line if needed and writes all the bytes. On any exception
    ''' the whole sequence runs once more, which for a TCP client means a fresh connect, and a
    ''' second failure is rethrown. It returns False only while the line is being stopped. For HTTP
    ''' and listener lines nothing is sent, but the bytes are still logged and True is returned.
    ''' </summary>
    Public Function CommOutput(ByVal bytes() As Byte, ByVal promptLinky As String) As Boolean
        Me.PromptLinky = promptLinky

        Dim skusilSomOtvorit As Boolean
        skusilSomOtvorit = False
retry:
        SyncLock mvarSynclockObject
            If mvarFlagZastavitLinku Then Return False
        End SyncLock

        Try
            OtvorLinkuAkNieJe()

            Select Case mvarPozadovanyTypKomunikacie
                Case E_PozadovanyTypKomunikacie.Rs232
                    mvarSerialPort.Write(bytes, 0, bytes.Length)

                Case E_PozadovanyTypKomunikacie.TcpIpClient,
                    E_PozadovanyTypKomunikacie.TcpIpSocket
                    mvarSocket.Send(bytes)
            End Select
            DebugLogZapis(bytes)
            Return True
        Catch ex As Exception
            If skusilSomOtvorit Then
                Throw ex

            Else
                skusilSomOtvorit = True
                ' Jumps back above the stop-flag check, so a line stopped in the meantime returns
                ' False instead of retrying.
                GoTo retry
            End If
        End Try
    End Function

    Public Function CommOutput(ByVal str As String, ByVal promptLinky As String) As Boolean
        Dim arr() As Byte = Encoding.Default.GetBytes(str.ToCharArray)
        Return CommOutput(arr, promptLinky)
    End Function

    ''' <summary>
    ''' Bytes readable now without blocking: BytesToRead for serial, Available for sockets, and 0
    ''' for other types or after the line has been stopped.
    ''' </summary>
    Public ReadOnly Property InBufferCount() As Integer
        Get
            Select Case mvarPozadovanyTypKomunikacie
                Case E_PozadovanyTypKomunikacie.Rs232
                    If IsNothing(mvarSerialPort) Then Return 0
                    Return (mvarSerialPort.BytesToRead)

                Case E_PozadovanyTypKomunikacie.TcpIpClient,
                    E_PozadovanyTypKomunikacie.TcpIpSocket
                    If IsNothing(mvarSocket) Then Return 0
                    Return (mvarSocket.Available)
                Case Else
                    Return 0

            End Select
        End Get
    End Property

    ''' <summary>
    ''' Reads without blocking. If bytes are waiting, it reads into a buffer sized from
    ''' InBufferCount; otherwise it returns an empty array, as it also does once the line is
    ''' stopped. Like CommOutput it retries once after an exception and rethrows the second one.
    ''' Received bytes go to the debug log.
    ''' </summary>
    Public Function CommInputBytes() As Byte()
        Dim skusilSomOtvorit As Boolean
        skusilSomOtvorit = False
retry:
        SyncLock mvarSynclockObject
            If mvarFlagZastavitLinku Then Return New Byte() {}
        End SyncLock

        Try
            OtvorLinkuAkNieJe()

            Dim iBytes As Integer
            iBytes = InBufferCount
            If iBytes > 0 Then
                ' Dim b(n - 1) makes n elements; for example, 5 waiting bytes give b(4) with
                ' indices 0 to 4.
                Dim b(iBytes - 1) As Byte

                Select Case mvarPozadovanyTypKomunikacie
                    Case E_PozadovanyTypKomunikacie.Rs232
                        mvarSerialPort.Read(b, 0, b.Length)

                    Case E_PozadovanyTypKomunikacie.TcpIpClient, E_PozadovanyTypKomunikacie.TcpIpSocket
                        mvarSocket.Receive(b, b.Length, SocketFlags.None)
                End Select

                DebugLogZapis(b)
                Return b

            End If
        Catch ex As Exception
            If skusilSomOtvorit Then
                Throw ex
            Else
                skusilSomOtvorit = True
                GoTo retry
            End If
        End Try
        Return New Byte() {}
    End Function

    Public Function CommInputString() As String
        Dim b() As Byte = CommInputBytes()
        ' Decoded with the default code page; an empty array gives "".
        Return System.Text.Encoding.Default.GetString(b)
    End Function

    ''' <summary>
    ''' Makes up to three attempts, each sending a fixed query and collecting replies for up to 5
    ''' seconds in 100 ms steps. The complete part of the input is searched for the reply header,
    ''' its checksum is verified, and its comma-separated payload gives kodVerzie (first field) and
    ''' the returned value (second field). A short reply, a bad checksum or an unexpected payload
    ''' ends the current attempt early. After three attempts it throws or returns "" according to
    ''' VyvolatExceptionAkChyba.
    ''' </summary>
    Public Function GprsKoncentratorRozpoznajImei(ByVal VyvolatExceptionAkChyba As Boolean, ByRef kodVerzie As String) As String
        Dim krokN As Integer = 1

retry:
        Dim k As Integer, pozicia As Integer, chkSucet As Integer, buff$, s$, com$, chk$, chkPorovnaj$
        buff = ""
        ' Reads and discards anything already waiting so stale input is not taken for the reply; s
        ' is then reused for the prompt text.
        s = CommInputString()

        s = Preloz("Getting version of the concentrator...")
        ' From the second attempt on, the attempt number is appended to the prompt, e.g. " 2".
        If krokN > 1 Then s = s & " " & krokN
        With Stopwatch.StartNew
            CommOutput("U@fffe?d6" & vbCrLf, s)
            Do While .ElapsedMilliseconds < 5000
                s = CommInputString()
                If s <> "" Then
                    buff = buff & s
                    Dim posLf As Integer
                    ' Splits at the last CRLF, so all complete lines from the reads so far are
                    ' handled as one block and a partial line stays in buff for the next read.
                    posLf = buff.LastIndexOf(vbCrLf)
                    If posLf >= 0 Then
                        Dim sprava$
                        sprava = buff.Substring(0, posLf)
                        buff = buff.Substring(posLf + vbCrLf.Length)
                        com = "feff" & "?="
                        pozicia = sprava.IndexOf("@" & com, 0, sprava.Length, StringComparison.InvariantCultureIgnoreCase)
                        If pozicia >= 0 Then
                            ' Keeps the text after the "@", so sprava now starts with com.
                            sprava = sprava.Substring(pozicia + 1)
                            If sprava.Length < com.Length + 2 Then
                                DebugLogZapis("Prilis kratka sprava", True)
                                Exit Do
                            End If
                            ' The last two characters are the expected checksum in lower-case hex.
                            ' The rest, header included, is summed by character code and kept
                            ' below 256 by subtracting 256. Example: a body "ab" sums 97 + 98 =
                            ' 195, hex "c3"; a sum of 10 gives "A", padded and lowered to "0a".
                            chkPorovnaj = sprava.Substring(sprava.Length - 2).ToLower
                            sprava = sprava.Substring(0, sprava.Length - 2)
                            chkSucet = 0
                            For k = 0 To sprava.Length - 1
                                chkSucet = chkSucet + AscW(sprava.Chars(k))
                                If chkSucet > 255 Then chkSucet = chkSucet - 256
                            Next
                            chk = Hex(chkSucet)
                            If chk.Length = 1 Then chk = "0" & chk
                            chk = chk.ToLower
                            If chk <> chkPorovnaj Then
                                DebugLogZapis("Nekorektná kontrolná suma", True)
                                Exit Do
                            End If
                            ' Removes the header, leaving only the payload fields.
                            sprava = sprava.Substring(com.Length)

                            If sprava.StartsWith("GSMKONC1_") Then
                                Dim a$()
                                a = sprava.Split(New Char() {","c})
                                kodVerzie = a(0)
                                If Not String.IsNullOrEmpty(a(1)) Then
                                    Dim imeiKonc$
                                    imeiKonc = a(1)
                                    DebugLogZapis("IMEI:" & imeiKonc, True)
                                    Return imeiKonc

                                Else
                                    DebugLogZapis("Neexistuje IMEI", True)
                                    Exit Do
                                End If

                            Else
                                Exit Do
                            End If

                        End If

                    End If

                End If

                Threading.Thread.Sleep(100)

            Loop

        End With

        ' krokN counts attempts: 1, 2 and 3 run the query, and 4 falls through to the failure
        ' path.
        krokN += 1
        If krokN <= 3 Then GoTo retry

        DebugLogZapis("Neprijatá odpoveď", True)
        If VyvolatExceptionAkChyba Then
            Throw New Exception(Preloz("Missing answer from the concentrator"))
        End If
        Return ""
    End Function

    Private mvarTag As Object
    ''' <summary>
    ''' Caller-owned value, only stored and returned under the lock.
    ''' </summary>
    Public Property Tag() As Object
        Get
            SyncLock mvarSynclockObject
                Return mvarTag
            End SyncLock
        End Get
        Set(ByVal value As Object)
            SyncLock mvarSynclockObject
                mvarTag = value
            End SyncLock
        End Set
    End Property


#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the first call stops the line; disposedValue makes later calls do nothing. A
        ' listener disposes its child lines through this same path.
        If Not Me.disposedValue Then
            If disposing Then
                ZastavLinku()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
