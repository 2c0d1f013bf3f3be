' Imports purchase and sales documents from CSV files through the CDN COM objects, creating one
' document per data line. Generuj_Dokumenty drives each run. LogowanieAutomatyczne opens the
' shared Login and Sesja, Importuj_FZ and Importuj_FS then run according to two toolbar buttons,
' and Wylogowanie runs last. Both import routines read their folder, separator, column mapping and
' defaults from the registry, save each document as soon as its line is mapped, and move each
' processed file to a separate folder. Failures are mostly logged through _writeFileLOG rather
' than rethrown, so the daily log is the main record of what happened.
Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.JK_Rejestry
Imports JK_Bibliotekax_4.Module_JK_Funkcje
Imports JK_Bibliotekax_4.Module_JK_Licencja
Imports JK_Bibliotekax_4.Module_Komunikat

Module GenerujDokumenty
    ''' <summary>
    ''' Every _writeFileLOG call assigns a new writer to this field and closes it before returning,
    ''' so outside that call the field holds a closed writer.
    ''' </summary>
    Public writeFileLOG As IO.TextWriter
    Private Login As CDNBase.ILogin
    Private Sesja As CDNBase.AdoSession
    Private Dokumenty As CDNHlmn.DokumentyHaMag
    Private Podmiot As CDNHeal.Kontrahent
    ''' <summary>
    ''' Created in LogowanieAutomatyczne and released in Wylogowanie. Login and Sesja come from it
    ''' and can only be used between those two calls.
    ''' </summary>
    Private Application As CDNBase.Application = Nothing
    ''' <summary>
    ''' Generuj_Dokumenty sets this to True when an exception escapes the imports. Nothing in this
    ''' module sets it back to False.
    ''' </summary>
    Public GenerujDokumenty_BLAD As Boolean = False
    Public Form_Status As New JK_Bibliotekax_4.JK_Form_Status
    ''' <summary>
    ''' Demo-mode stop flags, one per import routine. Once a flag is True, every later run of that
    ''' routine stops at its first file, because nothing here clears the flags.
    ''' </summary>
    Public _Import_Zablokowany_FS As Boolean = False
    Public _Import_Zablokowany_FZ As Boolean = False

    ''' <summary>
    ''' Returns True only when the folder read from the registry exists and both Login and
    ''' CreateSession succeed. A missing folder or any exception is logged and gives False. The
    ''' status-bar text is saved first and put back at the end on every path.
    ''' </summary>
    Public Function LogowanieAutomatyczne() As Boolean

        Dim _Kat_Opt As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj_Sciezka_Optima
        Dim _tmp As String = Form_Fiskal.TSL_Status.Text

        Form_Fiskal.Refresh()

        Form_Fiskal.TSL_Status.Text = "Logowanie do Optimy"
        _writeFileLOG(Form_Fiskal.TSL_Status.Text)

        LogowanieAutomatyczne = False

        Try

            My.Application.DoEvents()

            Dim _Operator As String = JK_Rejestry.Rejestr_Odczytaj("Nakladka_Operator", False)
            ' The stored password is passed through JK_Kr before it goes to Login.
            Dim _Password As String = JK_Bibliotekax_4.Module_JK_Funkcje.JK_Kr(JK_Rejestry.Rejestr_Odczytaj("Nakladka_Haslo", False), False, "")
            ' Removes every "CDN_" from the database setting and passes the rest to Login as the
            ' company. For example, "CDN_Firma" becomes "Firma".
            Dim _Firma As String = Replace(JK_Rejestry.Rejestr_Odczytaj("Serwer_Baza", False), "CDN_", "")

            Application = New CDNBase.Application
            ' Application already exists at this point, so Wylogowanie can still call UnlockApp on
            ' it when the folder is missing. Both current-directory settings are switched before
            ' LockApp and Login run.
            If FileIO.FileSystem.DirectoryExists(_Kat_Opt) Then
                Environment.CurrentDirectory = _Kat_Opt
                My.Computer.FileSystem.CurrentDirectory = _Kat_Opt

                ' Paired with the UnlockApp call in Wylogowanie.
                Application.LockApp(513, 5000)
                Login = Application.Login(_Operator, _Password, _Firma)
                Sesja = Login.CreateSession
                ' Set only after CreateSession returns, so an exception from LockApp, Login or
                ' CreateSession leaves the result False.
                LogowanieAutomatyczne = True
            Else
                _writeFileLOG("Błąd! Nie znalazłem Optimy w katalogu : " & _Kat_Opt)
            End If

        Catch ex As Exception
            _writeFileLOG("Błąd logowania do Optimy!" & vbCrLf & vbCrLf & ex.Message)
        End Try

        Form_Fiskal.TSL_Status.Text = _tmp

    End Function

    ''' <summary>
    ''' Drops the login, then unlocks and releases Application. Every exception is swallowed,
    ''' including the one raised when Application is Nothing because its creation failed, so this
    ''' can be called after a failed login. Sesja is not touched here.
    ''' </summary>
    Public Sub Wylogowanie()
        Try
            Login = Nothing

            Application.UnlockApp()
            Application = Nothing
            _writeFileLOG("Wylogowano z Optimy.")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted filter literal. For example,
    ''' AB'C becomes AB''C and the filter reads Knt_Kod = 'AB''C'.
    ''' </summary>
    Private Function _Sql_Tekst(ByVal _par As String) As String
        Return Replace(_par, "'", "''")
    End Function

    ''' <summary>
    ''' Imports every *.csv file in the purchase folder. For each file the first line is read and
    ''' discarded. Each further line becomes one document with one element, filled first from
    ''' registry defaults and then from the mapped columns, and is saved with Sesja.Save. After a
    ''' file is read, whether or not a line failed, it is copied to the processed folder and
    ''' deleted. Needs a successful LogowanieAutomatyczne first, because Sesja and Login are used
    ''' directly.
    ''' </summary>
    Private Sub Importuj_FZ()

        Dim _Tmp As String = Form_Fiskal.TSL_Status.Text
        Form_Fiskal.Refresh()
        Form_Fiskal.TSL_Status.Text = "Importowanie faktur zakupu..."
        _writeFileLOG(Form_Fiskal.TSL_Status.Text)

        ' The file list is fixed here, so files that arrive during the run wait for the next call.
        Dim _Pliki_Dokumentow() As String = IO.Directory.GetFiles(JK_LastChar(JK_Rejestry.Rejestr_Odczytaj("Ścieżka do folderu dok zakupu", False).ToString, "\"), "*.csv")

        Dim PlikOK As Boolean = False
        Dim OneTekst As String
        Dim Separator As String = JK_Rejestry.Rejestr_Odczytaj("Separator w pliku dok zakupu <TAB/ŚREDNIK/PRZECINEK>", False)
        ' The three named separators map to their characters. Any other registry value is kept as
        ' it stands and used for splitting directly.
        Select Case Separator.ToUpper
            Case "TAB" : Separator = vbTab
            Case "ŚREDNIK" : Separator = ";"
            Case "PRZECINEK" : Separator = ","
        End Select

        '<Pole, Pozycja_pliku>
        Dim PozycjaPlikuZPolem As New ArrayList
        ' Collects the field name of each mapping entry in order. The n-th name applies to the
        ' n-th cell of every data line.
        Dim WierszMapowania As String = ""

        Dim Argumenty() As String
        ' The mapping setting is a '#'-separated list of position;field entries. A field's column
        ' comes from the entry's place in this list. An entry with no ';' throws at Argumenty(1)
        ' and is skipped silently, so it takes no slot and every later field moves one column to
        ' the left. For example, '1;TrN_DataDok#2;POMIN#3;TrE_Ilosc' builds
        ' ',TrN_DataDok,POMIN,TrE_Ilosc'.
        For Each Pole_mapowania In JK_Rejestry.Rejestr_Odczytaj("Mapowanie kolumn w pliku dok zakupu", False).ToString.Split("#")
            Try
                Argumenty = Pole_mapowania.Split(";")
                PozycjaPlikuZPolem.Add({Argumenty(0), Argumenty(1)})
                WierszMapowania = WierszMapowania & "," & Argumenty(1).Trim
            Catch Kom As Exception

            End Try
        Next
        ' Mid from position 2 drops the leading comma, giving 'TrN_DataDok,POMIN,TrE_Ilosc'. An
        ' empty setting leaves an empty string, which later splits into one empty name that
        ' matches no field.
        WierszMapowania = Mid(WierszMapowania, 2).Trim

        Dim iKomunikatu As Integer = 0
        For Each _Plik_Dokumentu In _Pliki_Dokumentow
            ' In demo mode the counter rises once per file, and the sixth file trips the limit.
            ' With seven files, five are imported. Then the registry value is written, the flag is
            ' set, JK_Czy_Demo is called and the run jumps to the label. Files not yet reached
            ' stay in the input folder, because their archive step is skipped too.
            If _Czy_Wersja_Demo Then
                If _Import_Zablokowany_FZ Then
                    JK_Komunikat(1, 20, "Uwaga", "Wersja demo pozwala zaimportować |tylko 5 pierwszych pozycji towarowych!||Przerywam dalszy import.", "", 1, "", 0, True, -1, DialogResult.OK, -1, "", 0)
                    GoTo PodmienEndImportu
                Else
                    iKomunikatu = iKomunikatu + 1
                    If iKomunikatu > 5 Then
                        ' The purchase import writes Parametry6 here. The sales import writes
                        ' Parametry5 at the same point.
                        JK_Rejestry.Rejestr_Zapisz("Parametry6", JK_Bibliotekax_4.Module_JK_Funkcje.JK_Kr(Now.ToString, True, "") & JK_Bibliotekax_4.Module_JK_Funkcje.JK_Kr(Now.ToString, False, "") & "1", False)
                        _Import_Zablokowany_FZ = True
                        JK_Bibliotekax_4.Module_JK_Licencja.JK_Czy_Demo()
                        JK_Komunikat(1, 20, "Uwaga", "Wersja demo pozwala zaimportować |tylko 5 pierwszych pozycji towarowych!||Przerywam dalszy import.", "", 1, "", 0, True, -1, DialogResult.OK, -1, "", 0)
                        GoTo PodmienEndImportu
                    End If
                End If
            End If

            My.Application.DoEvents()
            Form_Fiskal.TSL_Status.Text = "Otwieram plik: " & _Plik_Dokumentu.ToString
            _writeFileLOG(Form_Fiskal.TSL_Status.Text)
            My.Application.DoEvents()

            ' The reader is closed after the whole header-and-lines block, on both the normal and
            ' the error path. An exception from the constructor itself, for example a locked file,
            ' leaves this routine and reaches Generuj_Dokumenty, which then skips the sales import
            ' as well.
            Dim Fil As New System.IO.StreamReader(_Plik_Dokumentu.ToString)
            Dim Pol() As String
            Dim PolWiel() As String
            ' The first line is taken as a header and thrown away, because cells are matched by
            ' position against the registry mapping, not by header names. A file with no lines is
            ' logged as badly structured but is still archived and deleted.
            OneTekst = Fil.ReadLine

            If Not IsNothing(OneTekst) Then
                Dim Dokument_HaMag As CDNHlmn.DokumentHaMag
                Dim Kolekcja_Dokumentow As CDNHlmn.DokumentyHaMag
                Dim Element As CDNHlmn.ElementHaMagClass
                Try
                    ' Each data line gets its own document and element, created below, and the
                    ' session is saved after it.
                    While True
                        OneTekst = Fil.ReadLine
                        If IsNothing(OneTekst) Then
                            Exit While
                        End If

                        ' A fresh collection is requested for every line, so each document is
                        ' saved on its own. Documents saved for earlier lines stay saved even if a
                        ' later line fails.
                        Kolekcja_Dokumentow = Sesja.CreateObject("CDN.DokumentyHaMag")

                        Dokument_HaMag = Kolekcja_Dokumentow.AddNew

                        ' Fixed kind and type for this routine. A TrN_Rodzaj or TrN_TypDokumentu
                        ' column overrides them.
                        Dokument_HaMag.Rodzaj = 301000
                        Dokument_HaMag.TypDokumentu = 301
                        ' Any value other than NIE, compared trimmed and case-insensitively, sets
                        ' Bufor to 1. This includes an empty value.
                        Dokument_HaMag.Bufor = IIf(JK_Rejestry.Rejestr_Odczytaj("FS/FZ do bufora", False).ToString.Trim.ToUpper = "NIE", 0, 1)
                        ' The default contractor and payer codes are read from the registry,
                        ' upper-cased and looked up before the cells are read. A TrN_PodID column
                        ' replaces the contractor, but no column changes the payer.
                        Dokument_HaMag.Podmiot =
                            Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_Kod = '" & _Sql_Tekst(JK_Rejestry.Rejestr_Odczytaj("Domyślny Kontrahent dla zakupu", False).ToString.Trim.ToUpper) & "'")

                        Dokument_HaMag.Platnik =
                            Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_Kod = '" & _Sql_Tekst(JK_Rejestry.Rejestr_Odczytaj("Domyślny Płatnik dla zakupu", False).ToString.Trim.ToUpper) & "'")


                        ' Element defaults come from the registry. The quantity setting has its
                        ' dots turned into commas before CDbl, which parses by the current
                        ' culture. For example, '1.5' becomes '1,5', which reads as one and a half
                        ' where the decimal separator is a comma.
                        Element = Dokument_HaMag.Elementy.AddNew
                        Element.TowarKod = JK_Rejestry.Rejestr_Odczytaj("Domyślna pozycja cennika dla zakupu", False).ToString.Trim
                        Element.Ilosc = CDbl(JK_Rejestry.Rejestr_Odczytaj("Domyślna ilość dla zakupu", False).ToString.Replace(".", ","))
                        Element.JM = JK_Rejestry.Rejestr_Odczytaj("Domyślna JM dla zakupu", False).ToString.Trim

                        ' Only the purchase routine adds this entry; the sales routine does not.
                        Element.CechyDlaDostawy.AddNew()


                        ' The loop runs over the mapping, not over Pol. A line with fewer cells
                        ' than mapped fields throws at Pol(i) and ends the file through the Catch
                        ' below. Cells beyond the mapping are ignored.
                        Pol = OneTekst.Split(Separator)

                        PolWiel = WierszMapowania.Split(",")
                        For i = 0 To PolWiel.Length - 1
                            ' POMIN marks a column to skip. The comparison ignores case.
                            If Not PolWiel(i).ToUpper = "POMIN" Then
                                ' Empty cells leave the default value unchanged.
                                If Not Pol(i).Trim = "" Then

                                    ' Each cell goes through both Select blocks. This one sets
                                    ' document header fields, the second sets element fields, and
                                    ' a name known to neither is ignored. Case labels are trimmed
                                    ' and upper-cased like the mapped name, so 'trn_datadok' in
                                    ' the mapping still matches. Cells are assigned as strings and
                                    ' left to convert to each property's type, so a cell that
                                    ' cannot be converted throws and ends the file.
                                    Select Case PolWiel(i).Trim.ToUpper
                                        Case "TrN_DataOpe".Trim.ToUpper
                                            Dokument_HaMag.DataSprzedazy = Pol(i).Trim
                                        Case "TrN_DataDok".Trim.ToUpper
                                            Dokument_HaMag.DataDok = Pol(i).Trim
                                        Case "TrN_DATAWYS".Trim.ToUpper
                                            Dokument_HaMag.DataWys = Pol(i).Trim
                                        Case "TrN_Termin".Trim.ToUpper
                                            Dokument_HaMag.Termin = Pol(i).Trim

                                        Case "PodID ".Trim.ToUpper
                                            Dokument_HaMag.PodID = Pol(i).Trim

                                        Case "TrN_Rodzaj".Trim.ToUpper
                                            Dokument_HaMag.Rodzaj = Pol(i).Trim


                                        Case "TrN_TypDokumentu".Trim.ToUpper
                                            Dokument_HaMag.TypDokumentu = Pol(i).Trim

                                        Case "TrN_Bufor".Trim.ToUpper
                                            Dokument_HaMag.Bufor = Pol(i).Trim
                                        Case "TrN_TypNB".Trim.ToUpper
                                            Dokument_HaMag.TypNB = Pol(i).Trim
                                        Case "TrN_FPlId".Trim.ToUpper
                                            ' The cell is matched against FPl_Nazwa, so this
                                            ' column carries the payment form's name.
                                            Dokument_HaMag.FormaPlatnosci =
                                                Sesja.CreateObject("CDN.FormyPlatnosci").Item("FPl_Nazwa = '" & _Sql_Tekst(Pol(i).Trim) & "'")
                                        Case "TrN_Termin".Trim.ToUpper
                                            Dokument_HaMag.Termin = Pol(i).Trim


                                        Case "TrN_PodID".Trim.ToUpper
                                            ' Looked up by contractor code; this replaces the
                                            ' registry default set above.
                                            Dokument_HaMag.Podmiot =
                                                Sesja.CreateObject("CDN.Kontrahenci").Item("KnT_Kod = '" & _Sql_Tekst(Pol(i).Trim) & "'")
                                        Case "TrN_OdbID".Trim.ToUpper
                                            Dokument_HaMag.Odbiorca = Sesja.CreateObject("CDN.Kontrahenci").Item("KnT_Kod = '" & _Sql_Tekst(Pol(i).Trim) & "'")

                                        Case "TRN_PODULICA".Trim.ToUpper
                                            Dokument_HaMag.PodAdres.Ulica = Pol(i).Trim
                                        Case "TRN_PODMIASTO".Trim.ToUpper
                                            Dokument_HaMag.PodAdres.Miasto = Pol(i).Trim
                                        Case "TRN_PODKODPOCZTOWY".Trim.ToUpper
                                            Dokument_HaMag.PodAdres.KodPocztowy = Pol(i).Trim
                                        Case "TRN_PODNIPKRAJ".Trim.ToUpper
                                            Dokument_HaMag.PodNipKraj = Pol(i).Trim
                                        Case "TrN_PODNIPE".Trim.ToUpper
                                            Dokument_HaMag.PodNipE = Pol(i).Trim
                                        Case "TrN_PODNAZWA1".Trim.ToUpper
                                            Dokument_HaMag.PodNazwa1 = Pol(i).Trim

                                        Case "TrN_MagZrdId".Trim.ToUpper
                                            ' Looked up by symbol. Only the found warehouse's ID
                                            ' is stored on the document.
                                            Dim _Mag_Zrodlowy As CDNHlmn.MagazynClass = Sesja.CreateObject("CDN.Magazyny").Item("Mag_Symbol = '" & _Sql_Tekst(Pol(i).Trim) & "'")
                                            Dokument_HaMag.MagazynZrodlowyID = _Mag_Zrodlowy.ID

                                        Case "TrN_Waluta".Trim.ToUpper
                                            Dokument_HaMag.WalutaSymbol = Pol(i).Trim

                                        ' Both column names lead to the same lookup. The
                                        ' upper-cased cell is tried against Kat_KodOgolny first
                                        ' and, if that throws, against Kat_KodSzczegol. If both
                                        ' throw, the miss is logged and the line continues without
                                        ' a category instead of failing.
                                        Case "Kat_KodOgolny".Trim.ToUpper, "Kat_KodSzczegol".Trim.ToUpper
                                            Dim _Kategoria As CDNHeal.Kategoria = Nothing
                                            Try
                                                Try
                                                    _Kategoria = Sesja.CreateObject("CDN.Kategorie", " UPPER(Kat_KodOgolny) = '" & _Sql_Tekst(Pol(i).Trim.ToUpper) & "'")
                                                Catch ex As Exception
                                                    _Kategoria = Sesja.CreateObject("CDN.Kategorie", " UPPER(Kat_KodSzczegol) = '" & _Sql_Tekst(Pol(i).Trim.ToUpper) & "'")
                                                End Try
                                            Catch ex As Exception
                                                _writeFileLOG("Błąd! Nie znalazłem kategorii : " & Pol(i).Trim & vbCrLf & vbCrLf & ex.Message)
                                                PlikOK = False
                                            End Try
                                            If Not IsNothing(_Kategoria) Then
                                                Dokument_HaMag.Kategoria = _Kategoria
                                            End If

                                        ' Sets only the description text, with no lookup.
                                        Case "TRN_KATEGORIA".Trim.ToUpper : Dokument_HaMag.KategoriaOpis = Pol(i).Trim
                                        Case "TRN_NUMEROBCY".Trim.ToUpper : Dokument_HaMag.NumerObcy = Pol(i).Trim
                                        Case "TRN_OPIS".Trim.ToUpper : Dokument_HaMag.Uwagi = Pol(i).Trim

                                        Case Else

                                    End Select

                                    ' Numeric element cells get the same dot-to-comma change as
                                    ' the default quantity, so '3.75' becomes '3,75'. TrE_TwrKod,
                                    ' TrE_Jm and TrE_Ilosc override the registry defaults set
                                    ' earlier.
                                    Select Case PolWiel(i).Trim.ToUpper
                                        Case "TrE_TwrKod".Trim.ToUpper : Element.TowarKod = Pol(i).Trim
                                        Case "TrE_Jm".Trim.ToUpper : Element.JM = Pol(i).Trim
                                        Case "TrE_TwrNazwa".Trim.ToUpper : Element.TowarNazwa = Pol(i).Trim
                                        Case "TrE_TwrOpis".Trim.ToUpper : Element.TowarOpis = Pol(i).Trim

                                        Case "TrE_Rabat".Trim.ToUpper : Element.Rabat = Pol(i).Trim.Replace(".", ",")
                                        Case "TrE_IloscJM".Trim.ToUpper : Element.IloscJM = Pol(i).Trim.Replace(".", ",")
                                        Case "TrE_Ilosc".Trim.ToUpper : Element.Ilosc = Pol(i).Trim.Replace(".", ",")
                                        Case "TrE_CenaW".Trim.ToUpper : Element.CenaW = Pol(i).Trim.Replace(".", ",")
                                        Case "TrE_CenaT".Trim.ToUpper : Element.CenaT = Pol(i).Trim.Replace(".", ",")

                                        Case Else

                                    End Select
                                End If
                            End If
                        Next
                        ' One save per line. If it throws, this line's document is not written and
                        ' the Catch ends the file.
                        Sesja.Save()
                        _writeFileLOG("Dodano dokument: " & Dokument_HaMag.NumerPelny)
                    End While
                Catch ex As Exception
                    ' Only the message is logged. The file is still copied to the archive and
                    ' deleted below. A new session drops the document of the failed line, so a
                    ' later save does not write it.
                    _writeFileLOG("Błąd!: " & ex.Message)
                    Sesja = Login.CreateSession
                End Try
            Else
                _writeFileLOG("Błąd!: Zła struktura pliku!")
            End If

            Fil.Close()

            ' The archived copy keeps the file name, taken after the last backslash: 'C:\in\a.csv'
            ' gives 'a.csv'. An existing copy with that name is overwritten. The source is deleted
            ' only after the copy, so a failed copy throws and leaves the file in the input
            ' folder.
            System.IO.File.Copy(_Plik_Dokumentu.ToString, JK_LastChar(JK_Rejestry.Rejestr_Odczytaj("Ścieżka do folderu dok zakupu wczytanych", False).ToString, "\") & Mid(_Plik_Dokumentu.ToString, InStrRev(_Plik_Dokumentu.ToString, "\") + 1), True)

            System.IO.File.Delete(_Plik_Dokumentu.ToString)
        Next
' Reached after the last file or by the demo-limit jump. Restores the status text and logs it.
PodmienEndImportu:
        Form_Fiskal.TSL_Status.Text = _Tmp

        _writeFileLOG(Form_Fiskal.TSL_Status.Text)

    End Sub

    ''' <summary>
    ''' Sales counterpart of Importuj_FZ, with its own registry keys, demo flag and Parametry5
    ''' value. The flow is the same: discard the first line, save one document per data line, apply
    ''' registry defaults, match columns by position, then archive and delete each file. Its fixed
    ''' kind and type are 302000 and 302, and it adds no CechyDlaDostawy entry to the element.
    ''' </summary>
    Private Sub Importuj_FS()

        Dim _Tmp As String = Form_Fiskal.TSL_Status.Text
        Form_Fiskal.Refresh()
        Form_Fiskal.TSL_Status.Text = "Importowanie faktur sprzedaży..."
        _writeFileLOG(Form_Fiskal.TSL_Status.Text)

        Dim _Pliki_Dokumentow() As String = IO.Directory.GetFiles(JK_LastChar(JK_Rejestry.Rejestr_Odczytaj("Ścieżka do folderu dok sprzedaży", False).ToString, "\"), "*.csv")

        Dim PlikOK As Boolean = False
        Dim OneTekst As String
        Dim Separator As String = JK_Rejestry.Rejestr_Odczytaj("Separator w pliku dok sprzedaży <TAB/ŚREDNIK/PRZECINEK>", False)
        Select Case Separator.ToUpper
            Case "TAB" : Separator = vbTab
            Case "ŚREDNIK" : Separator = ";"
            Case "PRZECINEK" : Separator = ","
        End Select


        Dim PozycjaPlikuZPolem As New ArrayList
        Dim WierszMapowania As String = ""

        Dim Argumenty() As String
        ' Uses the same position;field format as the purchase mapping, read from the sales key. A
        ' malformed entry again moves the later fields one column to the left.
        For Each Pole_mapowania In JK_Rejestry.Rejestr_Odczytaj("Mapowanie kolumn w pliku dok sprzedaży", False).ToString.Split("#")
            Try
                Argumenty = Pole_mapowania.Split(";")
                PozycjaPlikuZPolem.Add({Argumenty(0), Argumenty(1)})
                WierszMapowania = WierszMapowania & "," & Argumenty(1).Trim
            Catch Kom As Exception

            End Try
        Next
        WierszMapowania = Mid(WierszMapowania, 2).Trim

        Dim iKomunikatu As Integer = 0
        For Each _Plik_Dokumentu In _Pliki_Dokumentow

            ' Same five-file demo limit as the purchase import, counted with this routine's own
            ' local counter and stopped by its own module-level flag.
            If _Czy_Wersja_Demo Then
                If _Import_Zablokowany_FS Then
                    JK_Komunikat(1, 20, "Uwaga", "Wersja demo pozwala zaimportować |tylko 5 pierwszych pozycji towarowych!||Przerywam dalszy import.", "", 1, "", 0, True, -1, DialogResult.OK, -1, "", 0)
                    GoTo PodmienEndImportu
                Else
                    iKomunikatu = iKomunikatu + 1
                    If iKomunikatu > 5 Then
                        JK_Rejestry.Rejestr_Zapisz("Parametry5", JK_Bibliotekax_4.Module_JK_Funkcje.JK_Kr(Now.ToString, True, "") & JK_Bibliotekax_4.Module_JK_Funkcje.JK_Kr(Now.ToString, False, "") & "1", False)
                        _Import_Zablokowany_FS = True
                        JK_Bibliotekax_4.Module_JK_Licencja.JK_Czy_Demo()
                        JK_Komunikat(1, 20, "Uwaga", "Wersja demo pozwala zaimportować |tylko 5 pierwszych pozycji towarowych!||Przerywam dalszy import.", "", 1, "", 0, True, -1, DialogResult.OK, -1, "", 0)
                        GoTo PodmienEndImportu
                    End If
                End If
            End If

            My.Application.DoEvents()
            Form_Fiskal.TSL_Status.Text = "Otwieram plik: " & _Plik_Dokumentu.ToString
            _writeFileLOG(Form_Fiskal.TSL_Status.Text)
            My.Application.DoEvents()

            ' As in the purchase import, an exception while opening the file leaves this routine
            ' and reaches Generuj_Dokumenty.
            Dim Fil As New System.IO.StreamReader(_Plik_Dokumentu.ToString)
            Dim Pol() As String
            Dim PolWiel() As String
            OneTekst = Fil.ReadLine
            If Not IsNothing(OneTekst) Then
                Dim Dokument_HaMag As CDNHlmn.DokumentHaMag
                Dim Kolekcja_Dokumentow As CDNHlmn.DokumentyHaMag
                Dim Element As CDNHlmn.ElementHaMagClass
                Try
                    ' As in the purchase import, each data line gets its own document and element.
                    While True
                        OneTekst = Fil.ReadLine
                        If IsNothing(OneTekst) Then
                            Exit While
                        End If

                        Kolekcja_Dokumentow = Sesja.CreateObject("CDN.DokumentyHaMag")

                        Dokument_HaMag = Kolekcja_Dokumentow.AddNew

                        ' Fixed kind and type for sales. TrN_Rodzaj and TrN_TypDokumentu columns
                        ' can override them.
                        Dokument_HaMag.Rodzaj = 302000
                        Dokument_HaMag.TypDokumentu = 302
                        Dokument_HaMag.Bufor = IIf(JK_Rejestry.Rejestr_Odczytaj("FS/FZ do bufora", False).ToString.Trim.ToUpper = "NIE", 0, 1)
                        ' Registry defaults for sales. A TrN_PodID column can replace the
                        ' contractor, but not the payer.
                        Dokument_HaMag.Podmiot =
                            Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_Kod = '" & _Sql_Tekst(JK_Rejestry.Rejestr_Odczytaj("Domyślny Kontrahent dla sprzedaży", False).ToString.Trim.ToUpper) & "'")
                        Dokument_HaMag.Platnik =
                            Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_Kod = '" & _Sql_Tekst(JK_Rejestry.Rejestr_Odczytaj("Domyślny Płatnik dla sprzedaży", False).ToString.Trim.ToUpper) & "'")


                        Element = Dokument_HaMag.Elementy.AddNew
                        Element.TowarKod = JK_Rejestry.Rejestr_Odczytaj("Domyślna pozycja cennika dla sprzedaży", False).ToString.Trim
                        Element.Ilosc = CDbl(JK_Rejestry.Rejestr_Odczytaj("Domyślna ilość dla sprzedaży", False).ToString.Replace(".", ","))
                        Element.JM = JK_Rejestry.Rejestr_Odczytaj("Domyślna JM dla sprzedaży", False).ToString.Trim

                        ' Same positional matching as the purchase import: a line shorter than the
                        ' mapping throws at Pol(i) and ends the file.
                        Pol = OneTekst.Split(Separator)

                        PolWiel = WierszMapowania.Split(",")
                        For i = 0 To PolWiel.Length - 1
                            If Not PolWiel(i).ToUpper = "POMIN" Then
                                If Not Pol(i).Trim = "" Then

                                    Select Case PolWiel(i).Trim.ToUpper
                                        Case "TrN_DataOpe".Trim.ToUpper
                                            Dokument_HaMag.DataSprzedazy = Pol(i).Trim
                                        Case "TrN_DataDok".Trim.ToUpper
                                            Dokument_HaMag.DataDok = Pol(i).Trim
                                        Case "TrN_DATAWYS".Trim.ToUpper
                                            Dokument_HaMag.DataWys = Pol(i).Trim
                                        Case "TrN_Termin".Trim.ToUpper
                                            Dokument_HaMag.Termin = Pol(i).Trim

                                        Case "PodID ".Trim.ToUpper
                                            Dokument_HaMag.PodID = Pol(i).Trim

                                        Case "TrN_Rodzaj".Trim.ToUpper
                                            Dokument_HaMag.Rodzaj = Pol(i).Trim

                                        Case "TrN_TypDokumentu".Trim.ToUpper
                                            Dokument_HaMag.TypDokumentu = Pol(i).Trim

                                        Case "TrN_Bufor".Trim.ToUpper
                                            Dokument_HaMag.Bufor = Pol(i).Trim
                                        Case "TrN_TypNB".Trim.ToUpper
                                            Dokument_HaMag.TypNB = Pol(i).Trim
                                        Case "TrN_FPlId".Trim.ToUpper
                                            Dokument_HaMag.FormaPlatnosci =
                                                Sesja.CreateObject("CDN.FormyPlatnosci").Item("FPl_Nazwa = '" & _Sql_Tekst(Pol(i).Trim) & "'")
                                        Case "TrN_Termin".Trim.ToUpper
                                            Dokument_HaMag.Termin = Pol(i).Trim


                                        Case "TrN_PodID".Trim.ToUpper
                                            Dokument_HaMag.Podmiot =
                                                Sesja.CreateObject("CDN.Kontrahenci").Item("KnT_Kod = '" & _Sql_Tekst(Pol(i).Trim) & "'")
                                        Case "TrN_OdbID".Trim.ToUpper
                                            Dokument_HaMag.Odbiorca = Sesja.CreateObject("CDN.Kontrahenci").Item("KnT_Kod = '" & _Sql_Tekst(Pol(i).Trim) & "'")

                                        Case "TRN_PODULICA".Trim.ToUpper
                                            Dokument_HaMag.PodAdres.Ulica = Pol(i).Trim
                                        Case "TRN_PODMIASTO".Trim.ToUpper
                                            Dokument_HaMag.PodAdres.Miasto = Pol(i).Trim
                                        Case "TRN_PODKODPOCZTOWY".Trim.ToUpper
                                            Dokument_HaMag.PodAdres.KodPocztowy = Pol(i).Trim
                                        Case "TRN_PODNIPKRAJ".Trim.ToUpper
                                            Dokument_HaMag.PodNipKraj = Pol(i).Trim
                                        Case "TrN_PODNIPE".Trim.ToUpper
                                            Dokument_HaMag.PodNipE = Pol(i).Trim
                                        Case "TrN_PODNAZWA1".Trim.ToUpper
                                            Dokument_HaMag.PodNazwa1 = Pol(i).Trim

                                        Case "TrN_MagZrdId".Trim.ToUpper
                                            Dim _Mag_Zrodlowy As CDNHlmn.MagazynClass = Sesja.CreateObject("CDN.Magazyny").Item("Mag_Symbol = '" & _Sql_Tekst(Pol(i).Trim) & "'")
                                            Dokument_HaMag.MagazynZrodlowyID = _Mag_Zrodlowy.ID

                                        Case "TrN_Waluta".Trim.ToUpper
                                            Dokument_HaMag.WalutaSymbol = Pol(i).Trim

                                        ' Same two-step category lookup as the purchase import:
                                        ' general code first, detailed code if that throws, log
                                        ' and continue if both throw.
                                        Case "Kat_KodOgolny".Trim.ToUpper, "Kat_KodSzczegol".Trim.ToUpper
                                            Dim _Kategoria As CDNHeal.Kategoria = Nothing
                                            Try
                                                Try
                                                    _Kategoria = Sesja.CreateObject("CDN.Kategorie", " UPPER(Kat_KodOgolny) = '" & _Sql_Tekst(Pol(i).Trim.ToUpper) & "'")
                                                Catch ex As Exception
                                                    _Kategoria = Sesja.CreateObject("CDN.Kategorie", " UPPER(Kat_KodSzczegol) = '" & _Sql_Tekst(Pol(i).Trim.ToUpper) & "'")
                                                End Try
                                            Catch ex As Exception
                                                _writeFileLOG("Błąd! Nie znalazłem kategorii : " & Pol(i).Trim & vbCrLf & vbCrLf & ex.Message)
                                                PlikOK = False
                                            End Try
                                            If Not IsNothing(_Kategoria) Then
                                                Dokument_HaMag.Kategoria = _Kategoria
                                            End If

                                        Case "TRN_KATEGORIA".Trim.ToUpper : Dokument_HaMag.KategoriaOpis = Pol(i).Trim
                                        Case "TRN_NUMEROBCY".Trim.ToUpper : Dokument_HaMag.NumerObcy = Pol(i).Trim
                                        Case "TRN_OPIS".Trim.ToUpper : Dokument_HaMag.Uwagi = Pol(i).Trim

                                        Case Else

                                    End Select

                                    Select Case PolWiel(i).Trim.ToUpper
                                        Case "TrE_TwrKod".Trim.ToUpper : Element.TowarKod = Pol(i).Trim
                                        Case "TrE_Jm".Trim.ToUpper : Element.JM = Pol(i).Trim
                                        Case "TrE_TwrNazwa".Trim.ToUpper : Element.TowarNazwa = Pol(i).Trim
                                        Case "TrE_TwrOpis".Trim.ToUpper : Element.TowarOpis = Pol(i).Trim

                                        Case "TrE_Rabat".Trim.ToUpper : Element.Rabat = Pol(i).Trim.Replace(".", ",")
                                        Case "TrE_IloscJM".Trim.ToUpper : Element.IloscJM = Pol(i).Trim.Replace(".", ",")
                                        Case "TrE_Ilosc".Trim.ToUpper : Element.Ilosc = Pol(i).Trim.Replace(".", ",")
                                        Case "TrE_CenaW".Trim.ToUpper : Element.CenaW = Pol(i).Trim.Replace(".", ",")
                                        Case "TrE_CenaT".Trim.ToUpper : Element.CenaT = Pol(i).Trim.Replace(".", ",")

                                        Case Else

                                    End Select
                                End If
                            End If
                        Next
                        ' One save per line, as in the purchase import.
                        Sesja.Save()
                        _writeFileLOG("Dodano dokument: " & Dokument_HaMag.NumerPelny)
                    End While
                Catch ex As Exception
                    ' Same recovery as the purchase import: log the message, replace the session,
                    ' then archive the file.
                    _writeFileLOG("Błąd!: " & ex.Message)
                    Sesja = Login.CreateSession
                End Try
            Else
                _writeFileLOG("Błąd!: Zła struktura pliku!")
            End If

            Fil.Close()

            ' Sales files go to their own processed folder and overwrite a copy with the same
            ' name.
            System.IO.File.Copy(_Plik_Dokumentu.ToString, JK_LastChar(JK_Rejestry.Rejestr_Odczytaj("Ścieżka do folderu dok sprzedaży wczytanych", False).ToString, "\") & Mid(_Plik_Dokumentu.ToString, InStrRev(_Plik_Dokumentu.ToString, "\") + 1), True)

            System.IO.File.Delete(_Plik_Dokumentu.ToString)
        Next
PodmienEndImportu:
        Form_Fiskal.TSL_Status.Text = _Tmp

        _writeFileLOG(Form_Fiskal.TSL_Status.Text)

    End Sub

    ''' <summary>
    ''' Runs one full import: login, then purchases if TSB_I_FZ is checked, then sales if TSB_I_FS
    ''' is checked, always in that order. An exception escaping either routine, such as a file that
    ''' cannot be opened or archived, skips whatever has not run yet and sets GenerujDokumenty_BLAD.
    ''' Wylogowanie runs after the Try in every case, including a failed login.
    ''' </summary>
    Public Sub Generuj_Dokumenty()

        Try
            If LogowanieAutomatyczne() Then

                If Form_Fiskal.TSB_I_FZ.Checked Then
                    Importuj_FZ()
                End If

                If Form_Fiskal.TSB_I_FS.Checked Then
                    Importuj_FS()
                End If

            End If
        Catch ex As Exception
            GenerujDokumenty_BLAD = True

            ' The inner exception's message is logged when there is one, because it is usually
            ' more specific than the outer exception that wraps it.
            If Not IsNothing(ex.InnerException) Then
                _writeFileLOG("Błąd: " & ex.InnerException.Message)
            Else
                _writeFileLOG("Błąd: " & ex.Message)
            End If
        End Try
        Wylogowanie()

    End Sub


    ''' <summary>
    ''' Appends one line per call to a file named after the current day as yyyy_MM_dd.log in the
    ''' registry log folder, so each day gets a new file. The writer is opened, flushed and closed
    ''' on every call, so each entry is on disk as soon as it is written. Each line starts with a
    ''' millisecond timestamp followed by ' ; '. If the folder setting is wrong, the StreamWriter
    ''' constructor throws to the caller.
    ''' </summary>
    Public Sub _writeFileLOG(ByVal _par As String)
        writeFileLOG = New IO.StreamWriter(JK_LastChar(JK_Rejestry.Rejestr_Odczytaj("Ścieżka do folderu LOG", False).ToString, "\") & Format(Now, "yyyy_MM_dd") & ".log", True)
        writeFileLOG.WriteLine(Format(Now, "yyyy-MM-dd HH:mm:ss:fff") & " ; " & _par)
        writeFileLOG.Flush()
        writeFileLOG.Close()
    End Sub

End Module
