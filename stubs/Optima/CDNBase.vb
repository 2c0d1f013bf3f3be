' Stand-in for Optima's COM API, namespace CDNBase: Optima is a host program that is not to be had
' here. Only the members that GenerujDokumenty.vb calls; Save writes the documents to a text file.
Namespace CDNBase

    Public Class Application
        Private _Zablokowana As Boolean

        Public Sub LockApp(ByVal _Tryb As Integer, ByVal _Czas As Integer)
            _Zablokowana = True
        End Sub

        Public Function Login(ByVal _Operator As String, ByVal _Haslo As String, ByVal _Firma As String) As ILogin
            If Not _Zablokowana Then Throw New InvalidOperationException("Aplikacja nie została zablokowana (LockApp).")
            ' This stub ignores the password and fails only on an empty operator or company, while
            ' Optima also rejects a wrong password.
            If _Operator = "" Or _Firma = "" Then Throw New UnauthorizedAccessException("Nieprawidłowy operator lub firma.")
            Return New Logowanie(_Firma)
        End Function

        Public Sub UnlockApp()
            _Zablokowana = False
        End Sub
    End Class

    Public Interface ILogin
        Function CreateSession() As AdoSession
    End Interface

    Friend Class Logowanie
        Implements ILogin
        Private ReadOnly _Firma As String

        Sub New(ByVal _Firma As String)
            Me._Firma = _Firma
        End Sub

        Public Function CreateSession() As AdoSession Implements ILogin.CreateSession
            Return New AdoSession(_Firma)
        End Function
    End Class

    Public Class AdoSession
        Private ReadOnly _Firma As String
        Friend ReadOnly Dokumenty As New List(Of CDNHlmn.DokumentHaMag)
        Private ReadOnly _Magazyny As New List(Of String)

        Friend Sub New(ByVal _Firma As String)
            Me._Firma = _Firma
        End Sub

        Public Function CreateObject(ByVal _Nazwa As String, Optional ByVal _Filtr As String = "") As Object
            Select Case _Nazwa
                Case "CDN.DokumentyHaMag" : Return New CDNHlmn.DokumentyHaMag(Me)
                ' Here any code gives a record built from the code alone, while Optima finds only
                ' contractors stored for the company.
                Case "CDN.Kontrahenci" : Return New Kolekcja(Function(k) New CDNHeal.Kontrahent With {.Kod = k})
                Case "CDN.FormyPlatnosci" : Return New Kolekcja(Function(k) New CDNHeal.FormaPlatnosci With {.Nazwa = k})
                Case "CDN.Magazyny"
                    Return New Kolekcja(Function(k)
                                            If Not _Magazyny.Contains(k) Then _Magazyny.Add(k)
                                            ' The ID is one plus the symbol's place in the order
                                            ' of first lookup in this session, so MAG and then
                                            ' MAG2 get 1 and 2, while Optima gives a warehouse's
                                            ' stored ID.
                                            Return New CDNHlmn.MagazynClass With {.Symbol = k, .ID = _Magazyny.IndexOf(k) + 1}
                                        End Function)
                Case "CDN.Kategorie" : Return New CDNHeal.Kategoria With {.Kod = Kolekcja.Wartosc(_Filtr)}
            End Select
            Throw New ArgumentException("Nieznany obiekt: " & _Nazwa)
        End Function

        ''' <summary>
        ''' Writes each document of the session that changed since its last save as one line of
        ''' the company's file in the current folder. The number is given at the first save.
        ''' </summary>
        Public Sub Save()
            Dim _Plik As String = Path.Combine(Directory.GetCurrentDirectory, _Firma & "_dokumenty.txt")
            Dim _Wiersze As New List(Of String)
            If File.Exists(_Plik) Then _Wiersze.AddRange(File.ReadAllLines(_Plik))
            For Each _Dokument In Dokumenty
                If _Dokument.NumerPelny = "" Then
                    Dim _Prefiks As String = If(_Dokument.TypDokumentu = 301, "FZ/", "FS/")
                    Dim _Rok As String = "/" & _Dokument.DataDok.Year
                    Dim _Numery = _Wiersze.Select(Function(w) w.Split(ControlChars.Tab)(0)).Where(Function(n) n.StartsWith(_Prefiks) And n.EndsWith(_Rok)).Distinct
                    _Dokument.NumerPelny = _Prefiks & (_Numery.Count + 1) & _Rok
                End If
                Dim _Wiersz As String = _Dokument.NumerPelny & ControlChars.Tab & Pola(_Dokument)
                If _Wiersz <> _Dokument.Zapisany Then
                    File.AppendAllText(_Plik, _Wiersz & Environment.NewLine)
                    _Wiersze.Add(_Wiersz)
                    _Dokument.Zapisany = _Wiersz
                End If
            Next
        End Sub

        ''' <summary>
        ''' "Nazwa=wartość" for each public property that is set, numbers and dates in the
        ''' invariant form, tab separated.
        ''' </summary>
        Friend Shared Function Pola(ByVal _Obiekt As Object) As String
            Dim _Pola As New List(Of String)
            For Each _Wlasciwosc In _Obiekt.GetType.GetProperties
                If _Wlasciwosc.Name = "NumerPelny" Then Continue For
                Dim _Wartosc As Object = _Wlasciwosc.GetValue(_Obiekt, Nothing)
                If TypeOf _Wartosc Is Date Then
                    _Wartosc = CDate(_Wartosc).ToString("yyyy-MM-dd")
                ElseIf TypeOf _Wartosc Is IFormattable Then
                    _Wartosc = DirectCast(_Wartosc, IFormattable).ToString(Nothing, CultureInfo.InvariantCulture)
                End If
                If _Wartosc IsNot Nothing AndAlso _Wartosc.ToString <> "" Then _Pola.Add(_Wlasciwosc.Name & "=" & _Wartosc.ToString)
            Next
            Return String.Join(ControlChars.Tab, _Pola)
        End Function
    End Class

    ''' <summary>
    ''' A lookup collection: Item returns the record named by the quoted value of the filter, such
    ''' as Knt_Kod = 'ABC'.
    ''' </summary>
    Public Class Kolekcja
        Private ReadOnly _Rekord As Func(Of String, Object)

        Friend Sub New(ByVal _Rekord As Func(Of String, Object))
            Me._Rekord = _Rekord
        End Sub

        Public Function Item(ByVal _Filtr As String) As Object
            Return _Rekord(Wartosc(_Filtr))
        End Function

        Friend Shared Function Wartosc(ByVal _Filtr As String) As String
            Dim _Poczatek As Integer = _Filtr.IndexOf("'"c)
            Dim _Koniec As Integer = _Filtr.LastIndexOf("'"c)
            If _Poczatek < 0 Or _Koniec <= _Poczatek Then Throw New ArgumentException("Zły filtr: " & _Filtr)
            Return _Filtr.Substring(_Poczatek + 1, _Koniec - _Poczatek - 1).Replace("''", "'")
        End Function
    End Class

End Namespace
