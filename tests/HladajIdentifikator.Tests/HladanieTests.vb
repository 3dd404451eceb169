Imports System.IO

''' <summary>
''' Each test builds its files under its own temporary folder. Dispose deletes that folder.
''' </summary>
Public Class HladanieTests
    Implements IDisposable

    Private Const Kod As String = "0123456789abcde9"
    ''' <summary>
    ''' xUnit creates a new instance for each test, so the Guid gives every test a folder no other
    ''' test touches.
    ''' </summary>
    Private ReadOnly _koren As String = Path.Combine(Path.GetTempPath(), "hladanie-" & Guid.NewGuid.ToString("N"))

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(_koren) Then Directory.Delete(_koren, True)
    End Sub

    ''' <summary>
    ''' Creates the parent folders first, so names with a subfolder work. It returns the full path,
    ''' which is what the search reports.
    ''' </summary>
    Private Function Subor(nazov As String, obsah As String) As String
        Dim cesta As String = Path.Combine(_koren, nazov)
        Directory.CreateDirectory(Path.GetDirectoryName(cesta))
        File.WriteAllText(cesta, obsah)
        Return cesta
    End Function

    ''' <summary>
    ''' Builds az/zm-style text: a section, a key count, then numbered keys. For example,
    ''' AzZm("x","y") gives [Inicializacia], PocetKlucov=2, 1=x, 2=y, joined with CRLF.
    ''' </summary>
    Private Shared Function AzZm(ParamArray hodnoty() As String) As String
        Dim riadky As New List(Of String) From {"[Inicializacia]", "PocetKlucov=" & hodnoty.Length}
        For i As Integer = 1 To hodnoty.Length
            riadky.Add(i & "=" & hodnoty(i - 1))
        Next
        Return String.Join(vbCrLf, riadky)
    End Function

    <Fact>
    Public Sub Ukaz_NajdeKodVSuboroch5TypovAjVPodadresari()
        ' Expected path and description for each file. The xml code is upper case, so matching
        ' must ignore case. Its description joins the Priezvisko and Pc fields as "name #7". For
        ' az/zm it is the rest of the line after the code, leading space or semicolon included.
        ' mdb and mdf match on raw content and get an empty description.
        Dim ocakavane As New Dictionary(Of String, String) From {
            {Subor("osoby.dk.xml", "<Subor><Identifikatory>" &
                "<Identifikator><Kod>28ff6a8b01160044</Kod><Priezvisko>Iny</Priezvisko></Identifikator>" &
                "<Identifikator><Kod>" & Kod.ToUpper & "</Kod><Priezvisko>Novák</Priezvisko><Pc>7</Pc></Identifikator>" &
                "</Identifikatory></Subor>"), "Novák #7"},
            {Subor("a.az", AzZm("28ff6a8b01160044 Iny", Kod & " Dvere A")), " Dvere A"},
            {Subor(Path.Combine("pod", "b.zm"), AzZm(Kod & ";Brana")), ";Brana"},
            {Subor("c.mdb", "Standard Jet DB " & Kod), ""},
            {Subor("d.mdf", "MSSQL " & Kod), ""}}
        ' Not expected in the results: a .txt is not searched, f.az holds only another code, and
        ' $RECYCLE.BIN is skipped even though its file has the code.
        Subor("e.txt", Kod)
        Subor("f.az", AzZm("28ff6a8b01160044 Iny"))
        Subor(Path.Combine("$RECYCLE.BIN", "g.az"), AzZm(Kod & " Zmazane"))

        Dim najdene As List(Of frmHladanieIdentifikatora.claNajdenyIdentifikator)
        Using f As New frmHladanieIdentifikatora
            najdene = f.Ukaz(New List(Of String) From {_koren}, Kod)
        End Using

        ' Both sides are sorted by path because the search order is not fixed.
        Assert.Equal(ocakavane.OrderBy(Function(p) p.Key),
                     najdene.Select(Function(n) New KeyValuePair(Of String, String)(n.NazovSuboru, n.SuhrnnyPopisIdentifikatora)).OrderBy(Function(p) p.Key))
    End Sub

    <Fact>
    Public Sub Ukaz_CitaSuborSXmlDeklaraciouAjSuborOtvorenyInymProgramom()
        ' Starts with an XML declaration and a line break, which must not stop the file from being
        ' read.
        Dim xml As String = Subor("osoby.dk.xml", "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf &
            "<Subor><Identifikatory><Identifikator><Kod>" & Kod & "</Kod><Priezvisko>Novák</Priezvisko></Identifikator></Identifikatory></Subor>")
        Dim az As String = Subor("a.az", AzZm(Kod & " Dvere A"))

        Dim najdene As List(Of frmHladanieIdentifikatora.claNajdenyIdentifikator)
        ' Another program reads a.az and lets others only read it meanwhile.
        Using citatel As New FileStream(az, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using f As New frmHladanieIdentifikatora
                najdene = f.Ukaz(New List(Of String) From {_koren}, Kod)
            End Using
        End Using

        ' Ordinal sort fixes the order: "a.az" sorts before "osoby.dk.xml".
        Assert.Equal({az & "| Dvere A", xml & "|Novák"},
                     najdene.Select(Function(n) n.NazovSuboru & "|" & n.SuhrnnyPopisIdentifikatora).OrderBy(Function(t) t, StringComparer.Ordinal))
    End Sub

    <Fact>
    Public Sub Hladaj_VOkneVysledkovUkazeNajdeneSuborySPopismi()
        Dim az As String = Subor("a.az", AzZm(Kod & " Dvere A"))
        ZapisIni("[MAIN]", "pocet=1", "1=" & _koren)
        Dim riadky As New List(Of String())
        ' Only frmVysledky is examined. It records the header row and each item's cells, then
        ' closes so ShowDialog returns.
        Using straz As New StrazcaOkien(Sub(okno)
                                            Dim v As frmVysledky = TryCast(okno, frmVysledky)
                                            If v Is Nothing Then Exit Sub
                                            riadky.Add(v.lvwVysledky.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text).ToArray)
                                            For Each r As ListViewItem In v.lvwVysledky.Items
                                                riadky.Add(r.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray)
                                            Next
                                            v.Close()
                                        End Sub)
            Using f As New frmMain
                f.Show()
                f.txtKodIdentifikatora.Text = Kod
                f.btnHladaj.PerformClick()
            End Using
        End Using
        ' One header row ("Súbor", "Popis") and one row for the single matching file.
        Assert.Equal({New String() {"Súbor", "Popis"}, New String() {az, " Dvere A"}}, riadky)
    End Sub

    <Fact>
    Public Sub Hladaj_BezAdresarovAjSoZlouDlzkouKoduIbaOznamiChybu()
        ' Two cases: no folders, and a code of four characters. Each must end with just one
        ' message.
        For Each pripad In {({"pocet=0"}, Kod, "Nie sú určené žiadne adresáre"),
                            ({"pocet=1", "1=" & _koren}, "0123", "Treba zadať kód identifikátora s dĺžkou 16 znakov")}
            ZapisIni({"[MAIN]"}.Concat(pripad.Item1).ToArray)
            Using straz As New StrazcaOkien(Sub(okno) okno.Close())
                Using f As New frmMain
                    f.Show()
                    f.txtKodIdentifikatora.Text = pripad.Item2
                    f.btnHladaj.PerformClick()
                End Using
                Assert.Equal({pripad.Item3}, straz.Spravy)
                ' A single modal window means only the message box opened and no result window.
                Assert.Single(straz.Okna)
            End Using
        Next
    End Sub

End Class
