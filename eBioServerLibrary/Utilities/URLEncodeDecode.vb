Imports System.Text

Namespace Utilities
    ' Query strings that the pages hand on to each other travel as one URL-safe token.
    Public Class URLEncodeDecode
        Public Shared Function Encode(ByVal Text As String) As String
            Return Convert.ToBase64String(Encoding.UTF8.GetBytes(Text)).Replace("+", "-").Replace("/", "_").Replace("=", ".")
        End Function

        Public Shared Function Decode(ByVal Token As String) As String
            Return Encoding.UTF8.GetString(Convert.FromBase64String(Token.Replace("-", "+").Replace("_", "/").Replace(".", "=")))
        End Function

        ' Reads Key from "a=1&b=2"; keys match whatever their case, a missing key gives "".
        Public Shared Function GetQueryString(ByVal Query As String, ByVal Key As String) As String
            For Each Pair As String In Query.Split("&"c)
                Dim Parts() As String = Pair.Split(New Char() {"="c}, 2)
                If Parts(0).Equals(Key, StringComparison.OrdinalIgnoreCase) Then
                    Return If(Parts.Length > 1, Parts(1), "")
                End If
            Next
            Return ""
        End Function
    End Class
End Namespace
