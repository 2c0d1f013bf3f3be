Public Class Testy_Importu

    ''' <summary>
    ''' Fields are tab separated, and no separator is set for purchases in this test; FZ_B's price
    ''' uses a decimal comma where FZ_A's uses a point.
    ''' </summary>
    Private Const FZ_A As String = "Alfa Sp. z o.o.	ul. Polna 1	Warszawa	00-001	PL	1111111111	123.45	2026-12-01	Usługi	gotówka	PLN	opis A	MAG	FV/1/A"
    Private Const FZ_B As String = "Beta SA	ul. Leśna 2	Kraków	30-002	PL	2222222222	99,90	2026-12-02	Towary	przelew	EUR	opis B	MAG2	FV/2/B"

    ''' <summary>
    ''' The tenth field is empty, so two tabs meet. The second date is the one the sales test finds
    ''' as Termin.
    ''' </summary>
    Private Const FS_A As String = "Jan Kowalski	Długa 5	Gdańsk	80-001	PL	3333333333	10.50	2026-11-30	2026-12-14		gotówka	PLN	wew	Faktura 1"

    <Fact>
    Public Sub Import_FZ_kazdy_wiersz_to_dokument()
        Dim _Forma = Uruchom()
        Plik("zakup", "zakupy.csv", FZ_A, FZ_B)
        _Forma.TSB_I_FZ.Checked = True
        _Forma.TSB_Wykonaj.PerformClick()

        Dim _Dok = Dokumenty()
        Assert.Equal(2, _Dok.Length)
        ' Save gives purchase type 301 the prefix FZ/ and numbers it one past the count of
        ' distinct FZ/…/2026 numbers already in the file, so the lines read FZ/1/2026, then
        ' FZ/2/2026.
        Assert.StartsWith("FZ/1/2026	", _Dok(0))
        Assert.StartsWith("FZ/2/2026	", _Dok(1))
        Assert.Contains("PodNazwa1=Alfa Sp. z o.o.", _Dok(0))
        ' Pola writes numbers in invariant form, so 123.45 keeps its point and FZ_B's 99,90 is
        ' checked as 99.9, with the trailing zero dropped.
        Assert.Contains("CenaW=123.45", _Dok(0))
        Assert.Contains("DataDok=2026-12-01", _Dok(0))
        Assert.Contains("MagazynZrodlowyID=1", _Dok(0))
        Assert.Contains("TowarKod=USL1", _Dok(0))
        ' CechyDostawy.ToString gives its count of AddNew calls, so this shows one delivery
        ' feature added to the purchase element.
        Assert.Contains("CechyDlaDostawy=1", _Dok(0))
        Assert.Contains("PodNazwa1=Beta SA", _Dok(1))
        Assert.Contains("CenaW=99.9", _Dok(1))
        Assert.Contains("FormaPlatnosci=przelew", _Dok(1))
        Assert.Contains("NumerObcy=FV/2/B", _Dok(1))
        ' The imported file is moved rather than copied: the source folder is empty and the loaded
        ' folder holds the file under the same name.
        Assert.Empty(Pliki("zakup"))
        Assert.Equal({"zakupy.csv"}, Pliki("zakup_wczytane"))
        Assert.Contains("Dodano dokument: FZ/1/2026", Log())
        Assert.Contains("Dodano dokument: FZ/2/2026", Log())
        Assert.Contains("Wylogowano z Optimy.", Log())
    End Sub

    ''' <summary>The separator set in the options window is the one the sales import reads.</summary>
    <Fact>
    Public Sub Import_FS_z_ustawieniami_z_okna_opcji()
        Dim _Forma = Uruchom()
        ' This is registered before the click because Pokaz shows the options window modally, so
        ' PerformClick returns only once the window closes.
        Gdy_Otwarte(Function(o) TypeOf o Is JK_Bibliotekax_4.Form_Opcje,
                    Sub(o)
                        Dim _Opcje = DirectCast(o, JK_Bibliotekax_4.Form_Opcje)
                        For Each _Wiersz As DataGridViewRow In _Opcje.DGV_Opcje.Rows
                            ' Cell 0 holds the registry name, which for the program's own settings
                            ' is their label, so Zapisz writes the new value under that name.
                            If _Wiersz.Cells(0).Value.ToString.StartsWith("Separator w pliku dok sprzedaży") Then _Wiersz.Cells(2).Value = "ŚREDNIK"
                        Next
                        _Opcje.BT_Zapisz.PerformClick()
                    End Sub)
        _Forma.TSMI_Opcje.PerformClick()

        Plik("sprzedaz", "sprzedaz.csv", "Jan Kowalski;Długa 5;Gdańsk;80-001;PL;3333333333;10.50;2026-11-30;2026-12-14;;gotówka;PLN;wew;Faktura 1",
                                         "Anna Nowak;Krótka 6;Poznań;60-001;PL;4444444444;20;2026-11-29;2026-12-13;;przelew;PLN;wew;Faktura 2")
        _Forma.TSB_I_FS.Checked = True
        _Forma.TSB_Wykonaj.PerformClick()

        Dim _Dok = Dokumenty()
        Assert.Equal(2, _Dok.Length)
        Assert.StartsWith("FS/1/2026	", _Dok(0))
        Assert.Contains("PodNazwa1=Jan Kowalski", _Dok(0))
        Assert.Contains("CenaW=10.5", _Dok(0))
        Assert.Contains("Termin=2026-12-14", _Dok(0))
        Assert.Contains("Uwagi=Faktura 1", _Dok(0))
        ' Sales elements get no feature, yet the 0 still appears, because Pola drops only empty
        ' values and the count's text is "0".
        Assert.Contains("CechyDlaDostawy=0", _Dok(0))
        Assert.StartsWith("FS/2/2026	", _Dok(1))
        Assert.Contains("PodNazwa1=Anna Nowak", _Dok(1))
        Assert.Contains("CenaW=20", _Dok(1))
        Assert.Equal({"sprzedaz.csv"}, Pliki("sprzedaz_wczytane"))
    End Sub

    ''' <summary>The timer runs only the checked kinds; with both checked, purchases come first.</summary>
    <Fact>
    Public Sub Uruchomienie_z_zegara_tylko_zaznaczone_rodzaje()
        Dim _Forma = Uruchom("1")
        Plik("zakup", "z.csv", FZ_A)
        Plik("sprzedaz", "s.csv", FS_A)
        _Forma.TSB_I_FZ.Checked = True
        Czekaj(5000, Function() Pliki("zakup").Length = 0)
        Assert.Empty(Pliki("zakup"))
        Assert.Equal({"s.csv"}, Pliki("sprzedaz"))

        Plik("zakup", "z.csv", FZ_B)
        _Forma.TSB_I_FS.Checked = True
        Czekaj(5000, Function() Pliki("sprzedaz").Length = 0)
        Czekaj(100)
        ' FZ/2 comes before FS/1 because the purchase is saved first in the run with both kinds
        ' checked, and it takes number 2 since FZ/1/2026 is already in the file.
        Assert.Equal({"FZ/1", "FZ/2", "FS/1"}, Dokumenty.Select(Function(d) d.Substring(0, 4)))
    End Sub

    ''' <summary>The demo imports 5 files of a kind a run; the sixth stops at the message and the block stays.</summary>
    <Fact>
    Public Sub Limit_wersji_demo()
        ' Uruchom deletes the settings key, so no Licencja value exists and JK_Czy_Demo reports
        ' the demo, either through a failed check or an exception it catches.
        Dim _Forma = Uruchom()
        For i = 1 To 6
            Plik("zakup", "z" & i & ".csv", FZ_A)
        Next
        Dim _Komunikat As String = ""
        Gdy_Otwarte(Function(o) o.Text = "Uwaga", Sub(o)
                                                      _Komunikat = o.Controls(0).Text
                                                      o.Close()
                                                  End Sub)
        _Forma.TSB_I_FZ.Checked = True
        _Forma.TSB_Wykonaj.PerformClick()

        Assert.Contains("tylko 5 pierwszych", _Komunikat)
        Assert.Equal(5, Dokumenty.Length)
        Assert.Single(Pliki("zakup"))
        Assert.EndsWith("1", JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Parametry6", False))

        ' Clearing the default instance makes the next access build a new main window. The flag is
        ' reset first, so any True below comes from the new window's start.
        JK_OPT_Import_HA.My.MyProject.Forms.Form_Fiskal = Nothing
        GenerujDokumenty._Import_Zablokowany_FZ = False
        JK_OPT_Import_HA.My.MyProject.Forms.Form_Fiskal.Show()
        Assert.True(GenerujDokumenty._Import_Zablokowany_FZ)
        Assert.False(GenerujDokumenty._Import_Zablokowany_FS)
    End Sub

    <Fact>
    Public Sub Bledy_logowania_i_pliku()
        Dim _Forma = Uruchom()
        _Forma.TSB_I_FZ.Checked = True
        Plik("zakup", "krotki.csv", "Alfa	ul. Polna 1	Warszawa")
        JK_Bibliotekax_4.JK_Rejestry.Rejestr_Zapisz("Sciezka_Optima", Path.Combine(Katalog, "brak"), False)
        _Forma.TSB_Wykonaj.PerformClick()
        Assert.Contains("Błąd! Nie znalazłem Optimy w katalogu : " & Path.Combine(Katalog, "brak"), Log())
        Assert.Equal({"krotki.csv"}, Pliki("zakup"))

        JK_Bibliotekax_4.JK_Rejestry.Rejestr_Zapisz("Sciezka_Optima", Path.Combine(Katalog, "optima"), False)
        ' An empty operator makes the stub's Login throw, and the run logs this as a login error,
        ' leaving the file in place.
        JK_Bibliotekax_4.JK_Rejestry.Rejestr_Zapisz("Nakladka_Operator", "", False)
        _Forma.TSB_Wykonaj.PerformClick()
        Assert.Contains("Błąd logowania do Optimy!", Log())
        Assert.Equal({"krotki.csv"}, Pliki("zakup"))

        ' The failed line's document is not written by the sales import's save in the same run.
        JK_Bibliotekax_4.JK_Rejestry.Rejestr_Zapisz("Nakladka_Operator", "ADMIN", False)
        Plik("sprzedaz", "s.csv", FS_A)
        _Forma.TSB_I_FS.Checked = True
        _Forma.TSB_Wykonaj.PerformClick()
        Assert.Contains("Błąd!: ", Log())
        Assert.Equal({"FS/1"}, Dokumenty.Select(Function(d) d.Substring(0, 4)))
        ' Once Optima was reached, the short line did not stop the file being moved, unlike the
        ' two failed runs above.
        Assert.Equal({"krotki.csv"}, Pliki("zakup_wczytane"))
    End Sub

End Class
