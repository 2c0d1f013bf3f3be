' Runs a timed import loop: Timer3 fires every configured number of seconds and calls
' Generuj_Dokumenty when either the FS or the FZ import button is checked, while Timer4 counts the
' shared __czas field down to show the time until the next run. The constructor fills
' DGV_Par_Dodatkowe with default name/value settings and calls Ustal_Connection before the form
' loads. Load then reads the two import-block flags and the interval from the registry. TSB_C
' switches both timers together. Minimizing hides the window, and double-clicking the tray icon
' brings it back.
Imports JK_Bibliotekax_4
Public Class Form_Fiskal

    ''' <summary>
    ''' Set to True in the constructor before InitializeComponent and cleared only at the end of
    ''' Load, so that NumericUpDown1_ValueChanged ignores values set by the designer and by Load
    ''' instead of writing them back to the registry.
    ''' </summary>
    Public _load As Boolean


    Public demo As Boolean

    Private Sub Form_Fiskal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


        ' On first run the key is created with a value ending in "0", so the FS block flag keeps
        ' its current value. Later runs compare only the last character: Mid(s, s.Length) returns
        ' one character, and a value ending in "1" blocks FS import, while one ending in "0" does
        ' not.
        If JK_Rejestry.Rejestr_Czy_jest("Parametry5", False) = False Then
            JK_Rejestry.Rejestr_Zapisz("Parametry5", JK_Kr(Now.ToString, True, "") & JK_Kr(Now.ToString, False, "") & "0", False)
        Else
            _Import_Zablokowany_FS = Mid(JK_Rejestry.Rejestr_Odczytaj("Parametry5", False), JK_Rejestry.Rejestr_Odczytaj("Parametry5", False).ToString.Length) = "1"
        End If

        ' Same scheme as Parametry5, but it drives the FZ block flag.
        If JK_Rejestry.Rejestr_Czy_jest("Parametry6", False) = False Then
            JK_Rejestry.Rejestr_Zapisz("Parametry6", JK_Kr(Now.ToString, True, "") & JK_Kr(Now.ToString, False, "") & "0", False)
        Else
            _Import_Zablokowany_FZ = Mid(JK_Rejestry.Rejestr_Odczytaj("Parametry6", False), JK_Rejestry.Rejestr_Odczytaj("Parametry6", False).ToString.Length) = "1"
        End If

        TSMI_AutoStart.Visible = True
        TSL_Status.Visible = True

        demo = JK_Czy_Demo()

        JK_Rejestry.Rejestr_Zapisz("Parametry2", JK_Kr(JK_Kr(Now.ToString & 12345, True, ""), True, ""), False)
        Me.Text = "OPT Import HA [ver." & My.Application.Info.Version.ToString & "]" & IIf(demo = True, "  wersja demo", "")

        ' The interval is stored in seconds as text, with a default of "10". For example, 10
        ' becomes a Timer3.Interval of 10000 ms and a countdown start of 10.
        If JK_Rejestry.Rejestr_Czy_jest("Interwal", False) = False Then
            JK_Rejestry.Rejestr_Zapisz("Interwal", "10", False)
        End If
        ' This runs while _load is still True, so the ValueChanged handler does not save the value
        ' it just read back to the registry.
        NumericUpDown1.Value = JK_Rejestry.Rejestr_Odczytaj("Interwal", False)
        Timer3.Interval = CInt(NumericUpDown1.Value * 1000)
        __czas = CLng(Timer3.Interval / 1000)

        _load = False

        ' Only Timer3 is enabled here; Timer4 follows TSB_C only once that button is clicked.
        Timer3.Enabled = True
        TSL_Status.Text = "Status " & IIf(TSB_C.Checked = True, " - czuwanie ", " - czuwanie wstrzymane")
    End Sub

    Private Sub TSB_C_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSB_C.Click
        ' One checked state drives both the import timer and the countdown timer, so they start
        ' and stop together.
        Timer3.Enabled = TSB_C.Checked
        Timer4.Enabled = TSB_C.Checked
        ' Unchecking also clears and locks both import buttons, so a manual run through
        ' TSB_Wykonaj generates no documents until the user checks them again. Re-checking enables
        ' them but leaves them unchecked.
        If TSB_C.Checked = False Then
            TSB_I_FS.Checked = False
            TSB_I_FS.Enabled = False
            TSB_I_FZ.Checked = False
            TSB_I_FZ.Enabled = False
        Else
            TSB_I_FS.Enabled = True
            TSB_I_FZ.Enabled = True
            ' Timer3 starts its full interval again, so the countdown does too.
            __czas = CLng(Timer3.Interval / 1000)
        End If
        TSL_Status.Text = "Status " & IIf(TSB_C.Checked = True, " - czuwanie ", " - czuwanie wstrzymane")
    End Sub


    Sub New()

        ' This call is required by the designer.
        _load = True
        InitializeComponent()

        ' Each entry is a {name, value} pair of default settings. The column-mapping values hold
        ' pairs separated by "#", with ";" between the two parts of each pair.
        DGV_Par_Dodatkowe = New ArrayList
        DGV_Par_Dodatkowe.Add(New String() {"FS/FZ do bufora", "Tak"})

        DGV_Par_Dodatkowe.Add(New String() {"Ścieżka do folderu LOG", "c:\JK_OPT_Import_HA\LOG"})

        DGV_Par_Dodatkowe.Add(New String() {"Ścieżka do folderu dok sprzedaży", "c:\JK_OPT_Import_HA\sprzedaz"})
        DGV_Par_Dodatkowe.Add(New String() {"Ścieżka do folderu dok sprzedaży wczytanych", "c:\JK_OPT_Import_HA\sprzedaz_wczytane"})
        DGV_Par_Dodatkowe.Add(New String() {"Separator w pliku dok sprzedaży <TAB/ŚREDNIK/PRZECINEK>", "TAB"})

        DGV_Par_Dodatkowe.Add(New String() {"Mapowanie kolumn w pliku dok sprzedaży", "klient;TrN_PodNazwa1#" & _
                                                                                        "adres;trn_podulica#" & _
                                                                                        "miasto;trn_podmiasto#" & _
                                                                                        "kod;trn_Podkodpocztowy#" & _
                                                                                        "nipkod;trn_podnipKraj#" & _
                                                                                        "nip;trn_podNipE#" & _
                                                                                        "kwota;tre_cenaW#" & _
                                                                                        "sprzedaz;TrN_DataDok#" & _
                                                                                        "termin;trn_termin#" & _
                                                                                        "kategoria;trn_kategoria#" & _
                                                                                        "platnosc;trn_fplid#" & _
                                                                                        "waluta;trn_waluta#" & _
                                                                                        "opis_wew;POMIŃ#" & _
                                                                                        "opis_dok;trn_opis"})
        DGV_Par_Dodatkowe.Add(New String() {"Domyślna pozycja cennika dla sprzedaży", "USL1"})
        DGV_Par_Dodatkowe.Add(New String() {"Domyślna ilość dla sprzedaży", "1"})
        DGV_Par_Dodatkowe.Add(New String() {"Domyślna JM dla sprzedaży", "szt"})
        DGV_Par_Dodatkowe.Add(New String() {"Domyślny Kontrahent dla sprzedaży", "ZZZZZ"})
        DGV_Par_Dodatkowe.Add(New String() {"Domyślny Płatnik dla sprzedaży", "ZZZZZ"})

        DGV_Par_Dodatkowe.Add(New String() {"Ścieżka do folderu dok zakupu", "c:\JK_OPT_Import_HA\zakup"})
        DGV_Par_Dodatkowe.Add(New String() {"Ścieżka do folderu dok zakupu wczytanych", "c:\JK_OPT_Import_HA\zakup_wczytane"})
        DGV_Par_Dodatkowe.Add(New String() {"Separator w pliku dok zakupu <TAB/ŚREDNIK/PRZECINEK>", "TAB"})
        DGV_Par_Dodatkowe.Add(New String() {"Mapowanie kolumn w pliku dok zakupu", "kontrahent;TrN_PodNazwa1#" & _
                                                                                      "adres;trn_podulica#" & _
                                                                                      "miasto;trn_podmiasto#" & _
                                                                                      "kod;trn_podkodpocztowy#" & _
                                                                                      "nipkod;TrN_PodNipKraj#" & _
                                                                                      "nip;TrN_PodNipE#" & _
                                                                                      "kwota;TrE_CenaW#" & _
                                                                                      "data wpływu;TrN_DataDok#" & _
                                                                                      "kategoria;TrN_Kategoria#" & _
                                                                                      "platnosc;TrN_FPlId#" & _
                                                                                      "waluta;TrN_Waluta#" & _
                                                                                      "opis_dok;TrN_Opis#" & _
                                                                                      "magazyn;TrN_MagZrdId#" & _
                                                                                      "dokument;TrN_NumerObcy"})

        DGV_Par_Dodatkowe.Add(New String() {"Domyślna pozycja cennika dla zakupu", "USL1"})
        DGV_Par_Dodatkowe.Add(New String() {"Domyślna ilość dla zakupu", "1"})
        DGV_Par_Dodatkowe.Add(New String() {"Domyślna JM dla zakupu", "szt"})
        DGV_Par_Dodatkowe.Add(New String() {"Domyślny Kontrahent dla zakupu", "ZZZZZ"})
        DGV_Par_Dodatkowe.Add(New String() {"Domyślny Płatnik dla zakupu", "ZZZZZ"})

        _Wspolpraca_Z_Optima = True

        _Sprawdzac_Wersje = True

        Ustal_Connection(Me, "KB;KP", True)

        ' Ustal_Connection is called with Me, and its result is read back from Me.Tag. When Tag
        ' compares equal to False, End stops the whole process at once, before Load ever runs.
        If Me.Tag = False Then End

    End Sub

    Private Sub timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick

        ' The status text is saved here and restored at the end, so any text written to TSL_Status
        ' during Generuj_Dokumenty does not stay once the run is over.
        Dim s_status As String = TSL_Status.Text
        Me.Refresh()

        ' Timer3 is disabled for the duration of the run, so a slow Generuj_Dokumenty cannot be
        ' re-entered by the next tick. Manual runs through TSB_Wykonaj go through the same path.
        Timer3.Enabled = False
        Label_kolejne.Visible = False

        JK_Kr(JK_Kr(JK_Rejestry.Rejestr_Odczytaj("Parametry2", False), False, ""), False, "")

        If TSB_I_FS.Checked = True Or TSB_I_FZ.Checked = True Then

            Generuj_Dokumenty()

        End If


        ' The timer restarts only if standby is still on, and the countdown is reset to the full
        ' interval, e.g. 10 for 10000 ms.
        Timer3.Enabled = TSB_C.Checked

        If TSB_C.Checked = True Then
            Label_kolejne.Visible = True
            __czas = CLng(Timer3.Interval / 1000)
        End If

        TSL_Status.Text = s_status
    End Sub

    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        ' Skipped while _load is True. After load, a change both reschedules Timer3 and persists
        ' the new seconds value under "Interwal".
        If _load Then Exit Sub

        Timer3.Interval = CInt(NumericUpDown1.Value * 1000)
        __czas = CLng(Timer3.Interval / 1000)
        JK_Rejestry.Rejestr_Zapisz("Interwal", NumericUpDown1.Value.ToString, False)
    End Sub


    Private Sub TSB_F_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        TSL_Status.Text = "Status " & IIf(TSB_C.Checked = True, " - czuwanie ", " - czuwanie wstrzymane")
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        timer3_Tick(sender, e)
    End Sub

    ''' <summary>
    ''' Seconds left until the next Timer3 run. It is reset to Timer3.Interval / 1000 on load, on
    ''' resuming standby, after each run and on an interval change, and Timer4 decrements it.
    ''' </summary>
    Public __czas As Long

    Private Sub timer4_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer4.Tick
        ' The label shows the value before the decrement, so with a 10-second interval it reads
        ' 10, 9, 8 and so on until Timer3 resets the value.
        Label_kolejne.Text = "Kojejne działanie za " & __czas & " sekund."

        __czas = __czas - 1

        Label_kolejne.Refresh()
    End Sub

    Private Sub TSB_Wykonaj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSB_Wykonaj.Click
        ' A manual run reuses the timer handler, so it also pauses and re-arms Timer3 and resets
        ' the countdown.
        timer3_Tick(sender, e)
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        ' Show must come before restoring the window state, because SizeChanged hid the form when
        ' it was minimized.
        Me.Show()
        Me.WindowState = FormWindowState.Normal

    End Sub

    Private Sub Form_Fiskal_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged

        ' Minimizing hides the form instead of leaving it on the taskbar; NotifyIcon1 is then the
        ' way back.
        If Me.WindowState = FormWindowState.Minimized Then Me.Hide()
    End Sub

End Class
