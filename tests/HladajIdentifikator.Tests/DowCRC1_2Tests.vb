''' <summary>
''' Checks the CRC-8 rule: a code whose CRC is zero passes, one flipped bit fails, and a non-hex
''' digit throws.
''' </summary>
Public Class DowCRC1_2Tests

    <Fact>
    Public Sub KontrolujIdentifikator_PlatnyZmenenyANehexovy()
        Assert.True(DowCRC1_2.KontrolujIdentifikator("0123456789ABCDE9"))
        Assert.False(DowCRC1_2.KontrolujIdentifikator("0123456789ABCDF9"))
        Assert.ThrowsAny(Of FormatException)(Function() DowCRC1_2.KontrolujIdentifikator("K123456789ABCDE9"))
    End Sub

End Class
