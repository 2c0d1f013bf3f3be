' Stand-in for Optima's COM API, namespace CDNHeal (contractors and dictionaries): records named
' by the code the caller looks up.
Namespace CDNHeal

    Public Class Kontrahent
        Public Property Kod As String

        Public Overrides Function ToString() As String
            Return Kod
        End Function
    End Class

    Public Class FormaPlatnosci
        Public Property Nazwa As String

        Public Overrides Function ToString() As String
            Return Nazwa
        End Function
    End Class

    Public Class Kategoria
        Public Property Kod As String

        Public Overrides Function ToString() As String
            Return Kod
        End Function
    End Class

End Namespace
