Namespace SydaRa.Encryption
    ''' <summary>
    ''' The vendor's text encryption. Its key and cipher are not part of this build, so encrypted files
    ''' cannot be read here: Decrypt reports that, and the callers' error paths take over.
    ''' </summary>
    Public Class ASCII
        Public Function Decrypt(Text As String) As String
            Throw New NotSupportedException("This file is encrypted and cannot be read by this build")
        End Function
    End Class
End Namespace
