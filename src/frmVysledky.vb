''' <summary>
''' Lists the files in which the identifier was found, each with its description.
''' </summary>
Public Class frmVysledky

    Public Sub Ukaz(ByVal najdene As List(Of frmHladanieIdentifikatora.claNajdenyIdentifikator))
        lvwVysledky.Items.Clear()
        For Each najdeny As frmHladanieIdentifikatora.claNajdenyIdentifikator In najdene
            lvwVysledky.Items.Add(New ListViewItem(New String() {najdeny.NazovSuboru, najdeny.SuhrnnyPopisIdentifikatora}))
        Next
        ShowDialog()
    End Sub

End Class
