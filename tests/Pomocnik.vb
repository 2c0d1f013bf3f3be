''' <summary>
''' Starts the program's main window (its default instance) on fresh settings whose folders lie in
''' a new temporary folder, and reads what a run left there.
''' </summary>
Friend Module Pomocnik
    Friend Katalog As String

    Friend Function Uruchom(Optional ByVal _Interwal As String = "99999") As Form_Fiskal
        JK_OPT_Import_HA.My.MyProject.Forms.Form_Fiskal = Nothing
        GenerujDokumenty._Import_Zablokowany_FS = False
        GenerujDokumenty._Import_Zablokowany_FZ = False
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(JK_Rejestry.Klucz, False)
        Katalog = Path.Combine(Path.GetTempPath, Path.GetRandomFileName)
        For Each _Folder In {"LOG", "zakup", "zakup_wczytane", "sprzedaz", "sprzedaz_wczytane", "optima"}
            Directory.CreateDirectory(Path.Combine(Katalog, _Folder))
        Next
        For Each _Ustawienie In {"LOG|LOG", "zakupu|zakup", "zakupu wczytanych|zakup_wczytane", "sprzedaży|sprzedaz", "sprzedaży wczytanych|sprzedaz_wczytane"}
            Dim _Nazwa_Folder = _Ustawienie.Split("|"c)
            JK_Rejestry.Rejestr_Zapisz(If(_Nazwa_Folder(0) = "LOG", "Ścieżka do folderu LOG", "Ścieżka do folderu dok " & _Nazwa_Folder(0)), Path.Combine(Katalog, _Nazwa_Folder(1)), False)
        Next
        JK_Rejestry.Rejestr_Zapisz("Sciezka_Optima", Path.Combine(Katalog, "optima"), False)
        JK_Rejestry.Rejestr_Zapisz("Nakladka_Operator", "ADMIN", False)
        JK_Rejestry.Rejestr_Zapisz("Nakladka_Haslo", JK_Kr("tajne", True, ""), False)
        JK_Rejestry.Rejestr_Zapisz("Serwer_Baza", "CDN_Firma", False)
        JK_Rejestry.Rejestr_Zapisz("Interwal", _Interwal, False)
        Uruchom = JK_OPT_Import_HA.My.MyProject.Forms.Form_Fiskal
        Uruchom.Show()
    End Function

    ''' <summary>Writes an import file: the header line, then the data lines.</summary>
    Friend Sub Plik(ByVal _Folder As String, ByVal _Nazwa As String, ParamArray _Wiersze() As String)
        File.WriteAllLines(Path.Combine(Katalog, _Folder, _Nazwa), {"naglowek"}.Concat(_Wiersze))
    End Sub

    Friend Function Pliki(ByVal _Folder As String) As String()
        Return Directory.GetFiles(Path.Combine(Katalog, _Folder)).Select(Function(p) Path.GetFileName(p)).ToArray
    End Function

    ''' <summary>The documents that the Optima stand-in saved for the company.</summary>
    Friend Function Dokumenty() As String()
        Dim _Plik As String = Path.Combine(Katalog, "optima", "Firma_dokumenty.txt")
        Return If(File.Exists(_Plik), File.ReadAllLines(_Plik), {})
    End Function

    Friend Function Log() As String
        Return File.ReadAllText(Path.Combine(Katalog, "LOG", Format(Now, "yyyy_MM_dd") & ".log"))
    End Function

    ''' <summary>Runs _Akcja on the window that _Warunek picks once it is open (a modal one too).</summary>
    Friend Sub Gdy_Otwarte(ByVal _Warunek As Func(Of Form, Boolean), ByVal _Akcja As Action(Of Form))
        Dim _Zegar As New Timer With {.Interval = 100}
        AddHandler _Zegar.Tick, Sub()
                                    Dim _Okno = Application.OpenForms.Cast(Of Form).FirstOrDefault(_Warunek)
                                    If _Okno Is Nothing Then Exit Sub
                                    _Zegar.Dispose()
                                    _Akcja(_Okno)
                                End Sub
        _Zegar.Start()
    End Sub

    ''' <summary>Lets the window's timers run for the given time.</summary>
    Friend Sub Czekaj(ByVal _Ms As Integer, Optional ByVal _Do As Func(Of Boolean) = Nothing)
        Dim _Koniec = Now.AddMilliseconds(_Ms)
        While Now < _Koniec AndAlso (_Do Is Nothing OrElse Not _Do())
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub
End Module
