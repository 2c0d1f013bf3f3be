''' <summary>
''' The program's settings, one value a name, in its own key under HKEY_CURRENT_USER (with
''' _Wspolny under HKEY_LOCAL_MACHINE). A missing value reads as an empty text.
''' </summary>
Public Class JK_Rejestry

    Public Shared ReadOnly Property Klucz As String
        Get
            Return "Software\JK\" & Application.ProductName
        End Get
    End Property

    Private Shared Function Galaz(ByVal _Wspolny As Boolean) As RegistryKey
        Return If(_Wspolny, Registry.LocalMachine, Registry.CurrentUser).CreateSubKey(Klucz)
    End Function

    Public Shared Function Rejestr_Czy_jest(ByVal _Nazwa As String, ByVal _Wspolny As Boolean) As Boolean
        Using _Klucz = Galaz(_Wspolny)
            Return _Klucz.GetValue(_Nazwa) IsNot Nothing
        End Using
    End Function

    Public Shared Sub Rejestr_Zapisz(ByVal _Nazwa As String, ByVal _Wartosc As String, ByVal _Wspolny As Boolean)
        Using _Klucz = Galaz(_Wspolny)
            _Klucz.SetValue(_Nazwa, _Wartosc)
        End Using
    End Sub

    Public Shared Function Rejestr_Odczytaj(ByVal _Nazwa As String, ByVal _Wspolny As Boolean) As String
        Using _Klucz = Galaz(_Wspolny)
            Return CStr(_Klucz.GetValue(_Nazwa, ""))
        End Using
    End Function

    ''' <summary>The Optima folder, set in the options window.</summary>
    Public Shared Function Rejestr_Odczytaj_Sciezka_Optima() As String
        Return Rejestr_Odczytaj("Sciezka_Optima", False)
    End Function

End Class
