Namespace Library
    ''' <summary>
    ''' Compares two strings, for sorting lists of names.
    ''' </summary>
    Public Class StringComparer
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Return String.Compare(SydaRa.Conversion.ToText(x), SydaRa.Conversion.ToText(y))
        End Function
    End Class
End Namespace
