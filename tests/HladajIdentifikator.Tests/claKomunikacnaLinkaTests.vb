Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>The TCP links, over loopback.</summary>
Public Class claKomunikacnaLinkaTests
    Implements IDisposable

    Private ReadOnly _port As UInt16
    Private ReadOnly _prijate As New Concurrent.BlockingCollection(Of claKomunikacnaLinka)
    Private ReadOnly _listener As claKomunikacnaLinka

    Public Sub New()
        Dim volny As New TcpListener(IPAddress.Loopback, 0)
        volny.Start()
        ' Port 0 makes the system choose a free port, which is read and released. The listening
        ' link then binds it and adds each accepted link to _prijate.
        _port = CType(volny.LocalEndpoint, IPEndPoint).Port
        volny.Stop()
        _listener = New claKomunikacnaLinka(_port, AddressOf _prijate.Add)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Dispose()
    End Sub

    ''' <summary>
    ''' Appends whatever CommInputString returns until the text ends with koniec or Pockaj's five
    ''' seconds pass. It returns what it gathered even on timeout.
    ''' </summary>
    Private Shared Function Citaj(linka As claKomunikacnaLinka, koniec As String) As String
        Dim text As String = ""
        Pockaj(Function()
                   text &= linka.CommInputString()
                   Return text.EndsWith(koniec)
               End Function)
        Return text
    End Function

    <Fact>
    Public Sub KlientAPrijataLinka_SiVymeniaBajtyAZapisuSaDoDennehoLogu()
        Using klient As New claKomunikacnaLinka("127.0.0.1", _port)
            ' With debugging on, the bytes sent and received go to a daily log.
            klient.DebugovatKomunikaciuFlag = True
            Assert.True(klient.CommOutput("ping" & vbCrLf, ""))
            Dim server As claKomunikacnaLinka = Nothing
            ' Waits up to five seconds for the listener to accept the client.
            Assert.True(_prijate.TryTake(server, 5000))
            Assert.Equal("ping" & vbCrLf, Citaj(server, vbCrLf))
            server.CommOutput("pong", "")
            Assert.Equal("pong", Citaj(klient, "pong"))

            ' The log name is "DEBUG_TCP-", the host with dots turned into underscores, and the
            ' port. It sits in year, then month folders under DEBUG, with one file per day. Sent
            ' and received bytes follow each other in that one file.
            Dim nazov As String = "DEBUG_TCP-127_0_0_1-" & _port
            Dim log As String = Path.Combine(AdresarProgramu, "DEBUG", nazov, nazov & Now.ToString("_yyyy"),
                                             nazov & Now.ToString("_yyyyMM"), nazov & Now.ToString("_yyyyMMdd") & ".log")
            Assert.EndsWith("ping" & vbCrLf & "pong", File.ReadAllText(log))
        End Using
    End Sub

    <Fact>
    Public Sub GprsKoncentratorRozpoznajImei_SpravnaAChybnaKontrolnaSuma()
        ' The reply ending "5c" must yield the IMEI and the version code. The same reply ending
        ' "5d" must yield an empty IMEI and Nothing.
        For Each pripad In {("5c", "356938035643809", "GSMKONC1_12"), ("5d", "", Nothing)}
            Using klient As New claKomunikacnaLinka("127.0.0.1", _port)
                ' The concentrator answers each request with the reply and its checksum.
                Dim koncentrator = Threading.Tasks.Task.Run(
                    Sub()
                        Dim server As claKomunikacnaLinka = _prijate.Take()
                        For i As Integer = 1 To 3
                            ' Answers up to three requests. It stops as soon as a request does not
                            ' end as expected.
                            If Not Citaj(server, vbCrLf).EndsWith("U@fffe?d6" & vbCrLf) Then Exit Sub
                            server.CommOutput("@feff?=GSMKONC1_12,356938035643809" & pripad.Item1 & vbCrLf, "")
                        Next
                    End Sub)
                Dim kodVerzie As String = Nothing
                ' kodVerzie is filled through the ByRef argument.
                Assert.Equal(pripad.Item2, klient.GprsKoncentratorRozpoznajImei(False, kodVerzie))
                Assert.Equal(pripad.Item3, kodVerzie)
            End Using
        Next
    End Sub

End Class
