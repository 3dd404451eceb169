Imports System.IO
Imports System.Text
Imports Zarovnanie = HladajIdentifikator.frmReport1_0.HtmlReportDoc.HtmlBlock.HtmlReportTableBlock.E_TableColumnAlign

''' <summary>
''' Builds a small report and compares its exact HTML, then the bytes Save writes.
''' </summary>
Public Class HtmlReportDocTests

    <Fact>
    Public Sub Dokument_TitulokFarebnyTextATabulka_ToStringASave()
        Dim doc As New frmReport1_0.HtmlReportDoc With {.Title = "Správa"}
        doc.RootHtmlBlock.AddText("Nájdené", Color.Red)
        Dim tabulka = doc.RootHtmlBlock.AddTable(1)
        tabulka.AddColumn("Súbor", "70%", Zarovnanie.left)
        ' An empty width and align none produce a bare th with no attributes.
        tabulka.AddColumn("Popis", "", Zarovnanie.none)
        Dim riadok = tabulka.AddRow()
        riadok.AddCell("a.az", Zarovnanie.right)
        ' The colour's alpha is dropped, giving #0080FF, and the text is escaped to &lt;Dvere&gt;.
        riadok.AddCell("<Dvere>", textColor:=Color.FromArgb(128, 0, 128, 255))

        Dim html As String =
            "<html><head><meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"" /><title>Správa</title></head>" &
            "<body><span style="";color:#FF0000"">Nájdené</span><table border=""1"" width=""100%"">" &
            "<tr><th style=""width:70%"" align=""left"">Súbor</th><th>Popis</th></tr>" &
            "<tr><td align=""right"" style=""vertical-align:top""><span>a.az</span></td>" &
            "<td style=""vertical-align:top;color:#0080FF""><span>&lt;Dvere&gt;</span></td></tr></table></body></html>"
        Assert.Equal(html, doc.ToString)

        Dim nazov As String = Path.GetTempFileName()
        doc.Save(nazov)
        ' Save must write UTF-8 without a byte-order mark, byte for byte the same as ToString.
        Assert.Equal(New UTF8Encoding(False).GetBytes(html), File.ReadAllBytes(nazov))
        File.Delete(nazov)
    End Sub

End Class
