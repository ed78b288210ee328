' Stand-in for Fesersoft.Hashing.crc32, which no package registry serves. It hands the work on to
' SharpZipLib's CRC-32.
Namespace Fesersoft.Hashing

    Public Class crc32

        ''' <summary>
        ''' The CRC-32 of the text's UTF-8 bytes, from 0 to 4294967295. The callers store it as a
        ''' Long and compare it with the value of the next run.
        ''' </summary>
        Public Function CRC(ByVal Value As String) As Long
            Dim Checksum As New ICSharpCode.SharpZipLib.Checksum.Crc32
            Checksum.Update(System.Text.Encoding.UTF8.GetBytes(Value))
            Return Checksum.Value
        End Function
    End Class

End Namespace
