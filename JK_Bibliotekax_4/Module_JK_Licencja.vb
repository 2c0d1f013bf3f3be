''' <summary>
''' The licence check: the registry value "Licencja" must be a signature of this computer's name
''' under the maker's public key below. Without it the program is the demo.
''' </summary>
Public Module Module_JK_Licencja

    Public _Czy_Wersja_Demo As Boolean = True

    Private Const _Klucz_Publiczny As String = "<RSAKeyValue><Modulus>x7E+Jaq5Y37s0u+FxFSTFNAXhRuniujEVT4bB3a130Gye6Y/BPEtsGIEoHbOJzqKYMcKq/5V660kKFQ7k+elOsHyIK2kqMU05ZvIfbAQtNFkvK8RpIidnNy8JPcSCMaZFa7Bjd9pX0f/UAp6qESBBEjfpNNqVf3wmozAI8wVzEU=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"

    Public Function JK_Czy_Demo() As Boolean
        _Czy_Wersja_Demo = True
        Try
            Using _Rsa As New RSACryptoServiceProvider
                _Rsa.FromXmlString(_Klucz_Publiczny)
                _Czy_Wersja_Demo = Not _Rsa.VerifyData(Encoding.UTF8.GetBytes(Environment.MachineName.ToUpper), "SHA256",
                                                        Convert.FromBase64String(JK_Rejestry.Rejestr_Odczytaj("Licencja", False)))
            End Using
        Catch ex As Exception
        End Try
        Return _Czy_Wersja_Demo
    End Function

End Module
