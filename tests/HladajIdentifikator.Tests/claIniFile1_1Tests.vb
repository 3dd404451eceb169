Imports System.IO

Public Class claIniFile1_1Tests
    Implements IDisposable

    ''' <summary>
    ''' GetTempFileName creates an empty file. xUnit makes one instance per test, so each test gets
    ''' its own file.
    ''' </summary>
    Private ReadOnly _nazov As String = Path.GetTempFileName()

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(_nazov)
    End Sub

    ''' <summary>
    ''' Writes section [S] followed by the given lines, then opens the file.
    ''' </summary>
    Private Function Ini(ParamArray riadky() As String) As claIniFile1_1
        File.WriteAllLines(_nazov, {"[S]"}.Concat(riadky))
        Return New claIniFile1_1(_nazov)
    End Function

    <Fact>
    Public Sub IniBool_CitaAnoANieAInakVratiDefault()
        ' ANO, A and yes read as True; NIE and n read as False. "mozno" is neither, so it returns
        ' the default, checked with both True and False.
        Using subor As claIniFile1_1 = Ini("a=ANO", "b=A", "c=yes", "d=NIE", "e=n", "f=mozno")
            Assert.Equal({True, True, True, False, False, True},
                         {"a", "b", "c", "d", "e", "f"}.Select(Function(k) subor.IniBool("S", k, True)))
            Assert.False(subor.IniBool("S", "f", False))
        End Using
    End Sub

    <Fact>
    Public Sub IniNumeric_CiarkaAjBodkaSuDesatinnaZnackaObeNaraz()
        ' Comma and dot are each accepted as the decimal mark. "1.234,5" uses both, is rejected,
        ' and the default 9 comes back.
        Using subor As claIniFile1_1 = Ini("a=1,5", "b=1.5", "c=1.234,5")
            Assert.Equal(1.5, subor.IniNumeric("S", "a", 9))
            Assert.Equal(1.5, subor.IniNumeric("S", "b", 9))
            Assert.Equal(9.0, subor.IniNumeric("S", "c", 9))
        End Using
    End Sub

    <Fact>
    Public Sub IniDateTime_CitaStrnastCislicInakDefault()
        ' Fourteen digits in the order year, month, day, hour, minute, second are read. Twelve
        ' digits fall back to the default.
        Using subor As claIniFile1_1 = Ini("a=20131114093005", "b=201311140930")
            Assert.Equal(New DateTime(2013, 11, 14, 9, 30, 5), subor.IniDateTime("S", "a"))
            Assert.Equal(New DateTime(2000, 1, 1), subor.IniDateTime("S", "b", New DateTime(2000, 1, 1)))
        End Using
    End Sub

    <Fact>
    Public Sub ZapisaneHodnotySaVratia()
        ' Only [S] exists at first. Writing to "Nova" must create that section.
        Using subor As claIniFile1_1 = Ini()
            subor("Nova", "text") = "Dvere A"
            subor.IniBool("Nova", "bool") = True
            subor.IniNumeric("Nova", "cislo") = 2.5
            subor.IniDateTime("Nova", "cas") = New DateTime(2026, 12, 16, 8, 5, 59, 700)
            subor("S", "text") = "Brana"
            Assert.Equal("Dvere A", subor("Nova", "text"))
            Assert.True(subor.IniBool("Nova", "bool"))
            Assert.Equal(2.5, subor.IniNumeric("Nova", "cislo"))
            ' The value written had 700 ms, but it reads back without them, so only whole seconds
            ' are kept.
            Assert.Equal(New DateTime(2026, 12, 16, 8, 5, 59), subor.IniDateTime("Nova", "cas"))
            Assert.Equal("Brana", subor("S", "text"))
        End Using
    End Sub

End Class
