''' <summary>
''' Keeps a list of folders in an INI file next to the executable, reads an identifier code from a
''' serial link on a timer, and starts a search of those folders for a 16-character code. On load,
''' the INI file supplies the folder list and the port name, the link is opened from that port
''' without asking, and polling starts. Every change to the list is written back at once through
''' UlozZoznamAdresarov, and the INI object is flushed and disposed when the form closes. A search
''' passes the folder strings and the code to frmHladanieIdentifikatora and shows any hits in
''' frmVysledky.
''' </summary>
Public Class frmMain

    ''' <summary>
    ''' Created in frmMain_Load, and every method that reads or writes settings uses it without a
    ''' check, so none of them may run before Load.
    ''' </summary>
    Private main_ini As claIniFile1_1
    Private komunikacna_linka As claKomunikacnaLinka
    ''' <summary>
    ''' The MAIN section holds the folder count under "pocet", the folders under the keys "1" to
    ''' "n", and the port name under "port".
    ''' </summary>
    Private SEC_MAIN As String = "MAIN"
    Private KEY_POCET As String = "pocet"
    Private KEY_NAZOV_PORTU As String = "port"

    Private Sub Me_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' main_ini is Nothing only if Load stopped before creating it.
        If Not IsNothing(main_ini) Then
            main_ini.Flush()
            main_ini.Dispose()
        End If
    End Sub

    Private Sub NastavIcon(ff As Form)
        ' If the icon cannot be extracted, the form keeps its default icon and loading goes on.
        On Error Resume Next
        ff.Icon = Icon.ExtractAssociatedIcon(Application.ExecutablePath())
    End Sub

    Private Sub frmMain_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        NastavIcon(Me)

        ' For the folder C:\App and the assembly Foo this gives C:\App\Foo.ini; the check avoids a
        ' doubled backslash when the folder is a root such as C:\.
        Dim main_ini_name As String = My.Application.Info.DirectoryPath
        If Not main_ini_name.EndsWith("\") Then main_ini_name &= "\"
        main_ini_name &= My.Application.Info.AssemblyName & ".ini"
        main_ini = New claIniFile1_1(main_ini_name)
        ' A missing count gives 0, so the loop does not run. Blank entries are skipped, so a count
        ' of 3 with key 2 empty loads two folders, which the next save renumbers 1 and 2.
        Dim pocet As Integer = CInt(main_ini.IniNumeric(SEC_MAIN, KEY_POCET, 0))
        Dim adresar As String
        For I As Integer = 1 To pocet
            adresar = main_ini(SEC_MAIN, CStr(I), "")
            If Not String.IsNullOrEmpty(adresar) Then adresar = adresar.Trim
            If Not String.IsNullOrEmpty(adresar) Then lstZoznamAdresarov.Items.Add(adresar)
        Next

        ' Opens the stored port before the first poll, so that the first poll already reports
        ' whether a link exists.
        ZmenSeriovuLinku(False)

        '2013.11.14
        NacitanieIdentifikatoraFunc()
        ' Each tick repeats the poll and reads whatever has arrived since the last one.
        timNacitanieIdentifikatora.Start()

        AktualizujTitulkovyPruzok()

    End Sub

    ''' <summary>
    ''' Gives a title such as "Title v1.2 [COM3]", with empty brackets when no port is stored.
    ''' </summary>
    Private Sub AktualizujTitulkovyPruzok()
        Dim port As String = main_ini(SEC_MAIN, KEY_NAZOV_PORTU, "")
        If Not String.IsNullOrEmpty(port) Then port = port.Trim
        Dim s As String = String.Format("{0} v{1}.{2}", _
                                        My.Application.Info.Title, _
                                        My.Application.Info.Version.Major, My.Application.Info.Version.Minor)
        Me.Text = String.Format("{0} [{1}]", s, port)

    End Sub


    ''' <summary>
    ''' Remembers the last chosen folder for this session only; the first browse starts in the
    ''' application folder.
    ''' </summary>
    Private AdresarPreBrowse As String
    Private Sub btnNovyAdresar_Click(sender As System.Object, e As System.EventArgs) Handles btnNovyAdresar.Click
        Using fld As New FolderBrowserDialog
            If String.IsNullOrEmpty(AdresarPreBrowse) Then
                AdresarPreBrowse = My.Application.Info.DirectoryPath
            End If
            fld.SelectedPath = AdresarPreBrowse
            If fld.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            ' Duplicates are not checked, so the same folder can be added twice.
            Dim ind As Integer = lstZoznamAdresarov.Items.Add(fld.SelectedPath)
            lstZoznamAdresarov.SelectedIndex = ind

            AdresarPreBrowse = fld.SelectedPath
            UlozZoznamAdresarov()


        End Using
    End Sub

    Private Sub btnVymazatAdresar_Click(sender As Object, e As System.EventArgs) Handles btnVymazatAdresar.Click
        Try
            Dim col As ListBox.SelectedObjectCollection = lstZoznamAdresarov.SelectedItems
            If col.Count < 1 Then Exit Sub
            Dim adresar As Object
            If col.Count = 1 Then
                adresar = col.Item(0)
                If MsgBox("Odstrániť označený adresár zo zoznamu?" & vbNewLine & adresar.ToString, _
                          vbQuestion + vbYesNoCancel + vbDefaultButton2) <> vbYes Then Exit Sub
            Else
                If MsgBox("Odstrániť označené adresáre zo zoznamu?" & vbNewLine & String.Format("({0})", col.Count), _
                          vbQuestion + vbYesNoCancel + vbDefaultButton2) <> vbYes Then Exit Sub
            End If
            ' The selected items are copied first because removing from Items changes
            ' SelectedItems, which the loop would otherwise be enumerating.
            Dim adresare As New List(Of Object)
            For Each adresar In col
                adresare.Add(adresar)
            Next
            For Each adresar In adresare
                lstZoznamAdresarov.Items.Remove(adresar)
            Next
            UlozZoznamAdresarov()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' When the list shrinks from 3 to 2, key "3" stays in the file but is never read, because Load
    ''' reads only up to the count.
    ''' </summary>
    Private Sub UlozZoznamAdresarov()
        ' Written the way frmMain_Load reads it: the count, then the folders in list order.
        main_ini.IniNumeric(SEC_MAIN, KEY_POCET) = lstZoznamAdresarov.Items.Count
        For I As Integer = 1 To lstZoznamAdresarov.Items.Count
            main_ini(SEC_MAIN, CStr(I)) = lstZoznamAdresarov.Items(I - 1).ToString
        Next
    End Sub

    Private Sub btnHladaj_Click(sender As System.Object, e As System.EventArgs) Handles btnHladaj.Click
        If lstZoznamAdresarov.Items.Count = 0 Then
            MsgBox("Nie sú určené žiadne adresáre", MsgBoxStyle.Exclamation)
            lstZoznamAdresarov.Focus()
            Exit Sub
        End If

        ' The length is checked after trimming, so 15 characters, or 16 plus inner spaces that
        ' change the length, are rejected.
        Dim kod As String = txtKodIdentifikatora.Text
        If Not String.IsNullOrEmpty(kod) Then kod = kod.Trim
        If String.IsNullOrEmpty(kod) OrElse kod.Length <> 16 Then
            txtKodIdentifikatora.Focus()
            MsgBox("Treba zadať kód identifikátora s dĺžkou 16 znakov", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Using fr As New frmHladanieIdentifikatora
            Dim stringy_na_prehladanie As New List(Of String)
            For Each it As Object In lstZoznamAdresarov.Items
                stringy_na_prehladanie.Add(it.ToString)
            Next
            ' Ukaz must return a list, not Nothing, because Any is called on it; the results form
            ' opens only when the list has at least one hit.
            Dim najdene As List(Of frmHladanieIdentifikatora.claNajdenyIdentifikator) = fr.Ukaz(stringy_na_prehladanie, kod)

            If najdene.Any Then
                Using f As New frmVysledky
                    f.Ukaz(najdene)
                End Using
                Exit Sub

            Else
                MsgBox("Požadovaný identifikátor žiaľ nebol nájdený v daných súboroch", MsgBoxStyle.Exclamation)

            End If

        End Using

    End Sub

    '2013.11.14
    Private Sub NacitanieIdentifikatoraFunc()
        ' There is no link when no port is stored or opening it failed, and each tick then shows
        ' this notice.
        If IsNothing(komunikacna_linka) Then
            lblCitanieIdentifikatoraPrompt.Text = "Bez podpory komunikačnej linky"
            lblCitanieIdentifikatoraPrompt.ForeColor = Color.Blue
            Exit Sub
        End If
        Try
            ' Received text builds up in prijatyString across ticks until a CRLF arrives. Only the
            ' first complete line is handled per tick, and the rest waits for later ticks.
            Dim s As String = komunikacna_linka.CommInputString()
            If Not String.IsNullOrEmpty(s) Then
                prijatyString &= s
                Dim ind As Integer = prijatyString.IndexOf(vbCrLf)
                If ind >= 0 Then
                    Dim riadok As String = prijatyString.Substring(0, ind)
                    prijatyString = prijatyString.Substring(ind + vbCrLf.Length)
                    ' The prefixes are cut in the order K=, K0=, K1=, K2=, and each cut keeps the
                    ' text after it. "X K0=0123456789ABCDEF" becomes "0123456789ABCDEF", while a
                    ' line with no prefix is used as it is.
                    ind = riadok.IndexOf("K=", StringComparison.InvariantCultureIgnoreCase)
                    If ind >= 0 Then
                        riadok = riadok.Substring(ind + "K=".Length)
                    End If
                    ind = riadok.IndexOf("K0=", StringComparison.InvariantCultureIgnoreCase)
                    If ind >= 0 Then
                        riadok = riadok.Substring(ind + "K0=".Length)
                    End If
                    ind = riadok.IndexOf("K1=", StringComparison.InvariantCultureIgnoreCase)
                    If ind >= 0 Then
                        riadok = riadok.Substring(ind + "K1=".Length)
                    End If
                    ind = riadok.IndexOf("K2=", StringComparison.InvariantCultureIgnoreCase)
                    If ind >= 0 Then
                        riadok = riadok.Substring(ind + "K2=".Length)
                    End If
                    ' Lines shorter than 16 characters are dropped; otherwise only the first 16
                    ' characters are used.
                    If riadok.Length >= 16 Then
                        Dim identifikator As String = riadok.Substring(0, 16)

                        Try
                            ' The code goes into the text box only if KontrolujIdentifikator
                            ' accepts it and it is not this fixed value (case-insensitive). An
                            ' exception from the check just drops the line.
                            If DowCRC1_2.KontrolujIdentifikator(identifikator) AndAlso _
                                    String.Compare("0000ffffff0000f0", identifikator, True) <> 0 Then
                                txtKodIdentifikatora.Text = identifikator
                            End If
                        Catch ex As Exception
                            '2013.12.03
                        End Try
                    End If
                End If
            End If
            ' A successful poll clears the label, even when nothing arrived.
            lblCitanieIdentifikatoraPrompt.Text = ""
            lblCitanieIdentifikatoraPrompt.ForeColor = Control.DefaultForeColor
        Catch ex As Exception
            ' The error is shown in red, and the timer keeps polling on the next tick.
            lblCitanieIdentifikatoraPrompt.Text = ex.Message
            lblCitanieIdentifikatoraPrompt.ForeColor = Color.Red
        End Try
    End Sub

    '2013.11.14
    Private prijatyString As String
    Private Sub timNacitanieIdentifikatora_Tick(sender As System.Object, e As System.EventArgs) Handles timNacitanieIdentifikatora.Tick
        NacitanieIdentifikatoraFunc()
    End Sub

    Private Sub btnVolbaSeriovejLinky_Click(sender As System.Object, e As System.EventArgs) Handles btnVolbaSeriovejLinky.Click
        ZmenSeriovuLinku(True)
    End Sub

    ''' <summary>
    ''' With zobrazitDialog the user is asked for the link; a cancelled dialog leaves everything as
    ''' it was. The link open so far is then replaced by one made from the stored name.
    ''' </summary>
    Private Sub ZmenSeriovuLinku(ByVal zobrazitDialog As Boolean)
        Dim port As String = main_ini(SEC_MAIN, KEY_NAZOV_PORTU, "")
        If zobrazitDialog Then
            Using f As New frmUrcenieSeriovejLinky
                port = f.Ukaz(port, "Zvoľte komunikačnú linku čítačky identifikátorov")
            End Using
            If String.IsNullOrEmpty(port) Then Exit Sub
            main_ini(SEC_MAIN, KEY_NAZOV_PORTU) = port
            AktualizujTitulkovyPruzok()
        End If

        ' The old link is always disposed first. If opening the new one fails, komunikacna_linka
        ' stays Nothing, so the next tick replaces this error text with the no-link notice.
        If Not IsNothing(komunikacna_linka) Then komunikacna_linka.Dispose()
        komunikacna_linka = Nothing
        If Not String.IsNullOrEmpty(port) Then port = port.Trim
        If String.IsNullOrEmpty(port) Then Exit Sub
        Try
            komunikacna_linka = New claKomunikacnaLinka(port)
        Catch ex As Exception
            lblCitanieIdentifikatoraPrompt.Text = ex.Message
            lblCitanieIdentifikatoraPrompt.ForeColor = Color.Red
        End Try
    End Sub

End Class
