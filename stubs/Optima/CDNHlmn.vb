' Stand-in for Optima's COM API, namespace CDNHlmn (trade documents): only what
' GenerujDokumenty.vb sets and reads. Numbers and dates are typed, so the caller's conversions
' fill them.
Namespace CDNHlmn

    Public Class DokumentyHaMag
        Private ReadOnly _Sesja As CDNBase.AdoSession

        Friend Sub New(ByVal _Sesja As CDNBase.AdoSession)
            Me._Sesja = _Sesja
        End Sub

        Public Function AddNew() As DokumentHaMag
            AddNew = New DokumentHaMag
            _Sesja.Dokumenty.Add(AddNew)
        End Function
    End Class

    Public Class DokumentHaMag
        Friend Zapisany As String = ""
        Public Property NumerPelny As String = ""
        Public Property Rodzaj As Integer
        Public Property TypDokumentu As Integer
        Public Property Bufor As Integer
        Public Property TypNB As Integer
        Public Property Podmiot As CDNHeal.Kontrahent
        Public Property Platnik As CDNHeal.Kontrahent
        Public Property Odbiorca As CDNHeal.Kontrahent
        Public Property PodID As Integer
        Public Property FormaPlatnosci As CDNHeal.FormaPlatnosci
        Public Property DataDok As Date = Today
        Public Property DataSprzedazy As Date = Today
        Public Property DataWys As Date = Today
        Public Property Termin As Date = Today
        Public ReadOnly Property PodAdres As New Adres
        Public Property PodNipKraj As String
        Public Property PodNipE As String
        Public Property PodNazwa1 As String
        Public Property MagazynZrodlowyID As Integer
        Public Property WalutaSymbol As String
        Public Property Kategoria As CDNHeal.Kategoria
        Public Property KategoriaOpis As String
        Public Property NumerObcy As String
        Public Property Uwagi As String
        Public ReadOnly Property Elementy As New ElementyHaMag
    End Class

    Public Class Adres
        Public Property Ulica As String
        Public Property Miasto As String
        Public Property KodPocztowy As String

        Public Overrides Function ToString() As String
            Return Trim(Ulica & ", " & KodPocztowy & " " & Miasto).Trim(","c, " "c)
        End Function
    End Class

    Public Class ElementyHaMag
        Private ReadOnly _Elementy As New List(Of ElementHaMagClass)

        Public Function AddNew() As ElementHaMagClass
            AddNew = New ElementHaMagClass
            _Elementy.Add(AddNew)
        End Function

        Public Overrides Function ToString() As String
            Return String.Join(" | ", _Elementy.Select(Function(e) CDNBase.AdoSession.Pola(e)))
        End Function
    End Class

    Public Class ElementHaMagClass
        Public Property TowarKod As String
        Public Property TowarNazwa As String
        Public Property TowarOpis As String
        Public Property JM As String
        Public Property Ilosc As Double
        Public Property IloscJM As Double
        Public Property Rabat As Double
        Public Property CenaW As Double
        Public Property CenaT As Double
        Public ReadOnly Property CechyDlaDostawy As New CechyDostawy
    End Class

    ''' <summary>Delivery features of an element; the file shows how many were added.</summary>
    Public Class CechyDostawy
        Private _Ile As Integer

        Public Function AddNew() As Object
            _Ile += 1
            Return New Object
        End Function

        Public Overrides Function ToString() As String
            Return _Ile.ToString
        End Function
    End Class

    Public Class MagazynClass
        Public Property ID As Integer
        Public Property Symbol As String
    End Class

End Namespace
