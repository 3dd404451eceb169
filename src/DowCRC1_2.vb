''' <summary>
''' Dallas/Maxim 1-Wire CRC-8 (x^8+x^5+x^4+1, reflected 0x8C, start 0).
''' </summary>
Public Class DowCRC1_2

    ''' <summary>
    ''' The code is a 1-Wire ROM code written as 16 hex digits, its 8 bytes in written order. It is
    ''' valid when the CRC-8 over all 8 bytes, the CRC byte included, is 0. Text that is not hex
    ''' throws.
    ''' </summary>
    Public Shared Function KontrolujIdentifikator(ByVal identifikator As String) As Boolean
        Dim crc As Integer = 0
        For i As Integer = 0 To 7
            crc = crc Xor Convert.ToByte(identifikator.Substring(i * 2, 2), 16)
            For bit As Integer = 1 To 8
                If (crc And 1) <> 0 Then
                    crc = (crc >> 1) Xor &H8C
                Else
                    crc = crc >> 1
                End If
            Next
        Next
        Return crc = 0
    End Function

End Class
