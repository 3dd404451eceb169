Imports System.IO

''' <summary>
''' The identifier reader on COM9, played by socat on a pseudo-terminal linked as COM9 in the
''' working folder, where the program opens the port.
''' </summary>
Public Class CitackaTests

    ''' <summary>
    ''' Both codes are expected to reach the code field, so both must pass the CRC check. The
    ''' rejected codes sent later differ from Platny in its last digit.
    ''' </summary>
    Private Const Platny As String = "0123456789abcde9"
    Private Const InyPlatny As String = "28ff6a8b01160044"

    <Fact>
    Public Sub Citacka_PlatnyKodPrideDoPolaNeplatnyNie()
        Dim com9 As String = Path.Combine(Environment.CurrentDirectory, "COM9")
        ' socat creates a pseudo-terminal and links it as COM9 in the working folder. STDIO ties
        ' socat's standard input to that terminal, so anything written to StandardInput is what
        ' the program reads from its port. raw,echo=0 passes the bytes unchanged and sends nothing
        ' back.
        Dim socat As New ProcessStartInfo("socat", "PTY,link=" & com9 & ",raw,echo=0 STDIO") With {
            .UseShellExecute = False, .RedirectStandardInput = True}
        ' No folders and port COM9, so frmMain opens this link on its own when it starts.
        ZapisIni("[MAIN]", "pocet=0", "port=COM9")
        Using citacka As Process = Process.Start(socat)
            Try
                ' frmMain opens the port when it starts, so it is created only after socat has
                ' made the link.
                Assert.True(Pockaj(Function() File.Exists(com9)))
                Using f As New frmMain
                    f.Show()
                    Dim posli = Sub(text As String)
                                    citacka.StandardInput.Write(text)
                                    citacka.StandardInput.Flush()
                                End Sub

                    posli("K=" & Platny & vbCrLf)
                    Assert.True(Pockaj(Function() f.txtKodIdentifikatora.Text = Platny))
                    ' A code with one bit changed, then a code that fails the CRC. A rejected line
                    ' changes nothing, so there is no event to wait for. The test pumps messages
                    ' for a fixed second and then checks that the field still holds Platny.
                    posli("K=0123456789abcde8" & vbCrLf)
                    posli("K=0000FFFFFF0000F0" & vbCrLf)
                    Pockaj(Function() False, 1000)
                    Assert.Equal(Platny, f.txtKodIdentifikatora.Text)

                    ' One line split across two writes 300 ms apart. The field must get the whole
                    ' code, so the reader has to join the pieces until CRLF.
                    posli("K=28ff6a8b")
                    Pockaj(Function() False, 300)
                    posli("01160044" & vbCrLf)
                    Assert.True(Pockaj(Function() f.txtKodIdentifikatora.Text = InyPlatny))
                    Assert.Equal("", f.lblCitanieIdentifikatoraPrompt.Text)
                End Using
            Finally
                ' Killed in Finally so socat and its COM9 link do not outlive a failing assert.
                citacka.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub BezUlozenejLinky_NapisBezPodporyLinky()
        ' Without a port key, the prompt label must show the no-link text.
        ZapisIni("[MAIN]", "pocet=0")
        Using f As New frmMain
            f.Show()
            Assert.Equal("Bez podpory komunikačnej linky", f.lblCitanieIdentifikatoraPrompt.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ZmenaLinky_PrazdnyNazovOznamiNazovSaUloziZrusenieNicNemeni()
        ZapisIni("[MAIN]", "pocet=0")
        Dim dialog As frmUrcenieSeriovejLinky = Nothing
        Dim dialogOstalOtvoreny As Boolean
        ' Counts the modal windows StrazcaOkien hands over. Two clicks are expected to open
        ' exactly four: dialog, warning, question, dialog.
        Dim krok As Integer = 0
        Using straz As New StrazcaOkien(Sub(okno)
                                            krok += 1
                                            Select Case krok
                                                Case 1 ' the dialog, no name stored: Ok
                                                    dialog = okno
                                                    dialog.btnOk.PerformClick()
                                                Case 2 ' "enter a name": the name is typed
                                                    ' The warning is closed first. BeginInvoke then runs
                                                    ' the typing once the dialog's own loop resumes. At
                                                    ' that point it records whether the empty name left
                                                    ' the dialog open.
                                                    okno.Close()
                                                    dialog.BeginInvoke(Sub()
                                                                           dialogOstalOtvoreny = dialog.Visible
                                                                           dialog.txtNazovKomunikacnejLinky.Text = "COM7"
                                                                           dialog.btnOk.PerformClick()
                                                                       End Sub)
                                                Case 3 ' COM7 is not among this machine's ports: go on
                                                    ' Yes accepts COM7 even though this machine has no
                                                    ' such port.
                                                    okno.DialogResult = DialogResult.Yes
                                                Case 4 ' the dialog again: cancelled
                                                    CType(okno, frmUrcenieSeriovejLinky).btnCancel.PerformClick()
                                            End Select
                                        End Sub)
            Using f As New frmMain
                f.Show()
                ' The second round is cancelled, and the title and ini must still say COM7. So
                ' cancelling keeps the earlier choice.
                For i As Integer = 1 To 2
                    f.btnVolbaSeriovejLinky.PerformClick()
                    Assert.Equal("HladajIdentifikator v1.0 [COM7]", f.Text)
                    Using ini As New claIniFile1_1(Path.Combine(AdresarProgramu, "HladajIdentifikator.ini"))
                        Assert.Equal("COM7", ini("MAIN", "port"))
                    End Using
                Next
            End Using
            ' Only the two message boxes carry text. The dialog windows add nothing to Spravy.
            Assert.Equal({"Zadajte názov sériovej linky", "Zadaný názov sériovej linky nie je v zozname. Pokračovať?"}, straz.Spravy)
            Assert.True(dialogOstalOtvoreny)
            Assert.Equal(4, krok)
        End Using
    End Sub

End Class
