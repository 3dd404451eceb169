Imports System.IO

Public Class frmMainTests

    <Fact>
    Public Sub Start_ZobraziAdresareZIniZoradeneANazovLinkyVTitulku()
        ' The blank entry "   " is left out, the rest is sorted, and the port name goes into the
        ' title.
        ZapisIni("[MAIN]", "pocet=3", "1=/data/zeta", "2=   ", "3=/data/alfa", "port=COM9")
        Using f As New frmMain
            f.Show()
            Assert.Equal({"/data/alfa", "/data/zeta"}, f.lstZoznamAdresarov.Items.Cast(Of String))
            Assert.Equal("HladajIdentifikator v1.0 [COM9]", f.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PridanieAVymazanieAdresara_UloziZoznamANovyFrmMainHoNacita()
        ZapisIni("[MAIN]", "pocet=2", "1=/data/alfa", "2=/data/beta")
        ' Windows with message text are answered Yes; any other dialog gets OK.
        Using straz As New StrazcaOkien(Sub(okno) okno.DialogResult = If(TextSpravy(okno) Is Nothing, DialogResult.OK, DialogResult.Yes))
            Using f As New frmMain
                f.Show()
                ' Accepting the folder dialog adds AdresarProgramu, as the final list shows.
                f.btnNovyAdresar.PerformClick()
                ' ClearSelected leaves only /data/alfa selected, so only that entry is deleted
                ' after the Yes.
                f.lstZoznamAdresarov.ClearSelected()
                f.lstZoznamAdresarov.SelectedItem = "/data/alfa"
                f.btnVymazatAdresar.PerformClick()
            End Using
        End Using
        ' A new frmMain reads the ini again, so the list must have been saved.
        Using f As New frmMain
            f.Show()
            Assert.Equal({"/data/beta", AdresarProgramu}, f.lstZoznamAdresarov.Items.Cast(Of String))
        End Using
    End Sub

End Class
