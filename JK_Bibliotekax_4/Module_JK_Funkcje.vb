Public Module Module_JK_Funkcje

    ''' <summary>
    ''' Encrypts (_Szyfruj True) a text to hex digits, or decrypts them back. A text that is not
    ''' such hex digits decrypts to itself, so no text throws.
    ''' </summary>
    Public Function JK_Kr(ByVal _Tekst As String, ByVal _Szyfruj As Boolean, ByVal _Klucz As String) As String
        Dim _Bajty_Klucza() As Byte = Encoding.UTF8.GetBytes(If(_Klucz = "", "JK_Bibliotekax_4", _Klucz))
        Dim _Bajty() As Byte
        If _Szyfruj Then
            _Bajty = Encoding.UTF8.GetBytes(_Tekst)
        Else
            If _Tekst.Length Mod 2 = 1 OrElse Not _Tekst.All(Function(z) Uri.IsHexDigit(z)) Then Return _Tekst
            _Bajty = Enumerable.Range(0, _Tekst.Length \ 2).Select(Function(i) Convert.ToByte(_Tekst.Substring(i * 2, 2), 16)).ToArray
        End If
        For i = 0 To _Bajty.Length - 1
            _Bajty(i) = _Bajty(i) Xor _Bajty_Klucza(i Mod _Bajty_Klucza.Length) Xor CByte(i * 31 And 255)
        Next
        Return If(_Szyfruj, String.Concat(_Bajty.Select(Function(b) b.ToString("X2"))), Encoding.UTF8.GetString(_Bajty))
    End Function

    ''' <summary>Ends the text with _Znak, such as a folder path with "\".</summary>
    Public Function JK_LastChar(ByVal _Tekst As String, ByVal _Znak As String) As String
        Return If(_Tekst.EndsWith(_Znak), _Tekst, _Tekst & _Znak)
    End Function

End Module
