''' <summary>
''' xUnit tests that drive the main window and its options dialog, then check both the visible state
''' and the values written through JK_Rejestry. Most tests start the window with Uruchom and assert
''' what it produced: title, stored defaults, timer interval, toolbar state, tray behaviour and the
''' auto-start item. The registry key is shared state between tests.
''' Brak_polaczenia_i_anulowanie_opcji clears it first so that no stored connection exists. The last
''' test calls JK_Kr directly as a round trip, with no window.
''' </summary>
Public Class Testy_Okna

    <Fact>
    Public Sub Start_zapisuje_ustawienia_domyslne()
        Dim _Forma = Uruchom()
        Assert.EndsWith("  wersja demo", _Forma.Text)
        Assert.StartsWith("OPT Import HA [ver.", _Forma.Text)
        Assert.Equal("99999", JK_Rejestry.Rejestr_Odczytaj("Interwal", False))
        Assert.EndsWith("0", JK_Rejestry.Rejestr_Odczytaj("Parametry5", False))
        Assert.EndsWith("0", JK_Rejestry.Rejestr_Odczytaj("Parametry6", False))
        Assert.True(JK_Rejestry.Rejestr_Czy_jest("Parametry2", False))
        Assert.Equal("TAB", JK_Rejestry.Rejestr_Odczytaj("Separator w pliku dok zakupu <TAB/ŚREDNIK/PRZECINEK>", False))
        Assert.Equal("USL1", JK_Rejestry.Rejestr_Odczytaj("Domyślna pozycja cennika dla sprzedaży", False))
        Assert.True(_Forma.TSMI_AutoStart.Available)
    End Sub

    ''' <summary>With the Optima connection missing the options window asks; cancelled, Tag is False.</summary>
    <Fact>
    Public Sub Brak_polaczenia_i_anulowanie_opcji()
        ' Passing False lets the delete succeed even when the key does not exist, so the test
        ' starts from an empty key either way.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(JK_Rejestry.Klucz, False)
        Dim _Zapytano As Boolean
        ' The handler stands in for the user. It marks that the options form appeared and closes
        ' it unconfirmed, which is the cancel case the Tag check relies on.
        Gdy_Otwarte(Function(o) TypeOf o Is Form_Opcje, Sub(o)
                                                           _Zapytano = True
                                                           o.Close()
                                                       End Sub)
        Using _Forma As New Form_Pusta With {._Wspolpraca_Z_Optima = True}
            _Forma.DGV_Par_Dodatkowe.Add(New String() {"FS/FZ do bufora", "Tak"})
            _Forma.Ustal_Connection(_Forma, "KB;KP", True)
            Assert.True(_Zapytano)
            Assert.Equal(False, _Forma.Tag)
            ' The row added to DGV_Par_Dodatkowe is expected in the registry even though the
            ' dialog was cancelled.
            Assert.Equal("Tak", JK_Rejestry.Rejestr_Odczytaj("FS/FZ do bufora", False))
        End Using
    End Sub

    <Fact>
    Public Sub Interwal_od_razu_i_na_kolejny_start()
        Dim _Forma = Uruchom()
        ' Timer3 counts milliseconds, so 99999 seconds becomes 99999 × 1000 = 99999000.
        Assert.Equal(99999000, _Forma.Timer3.Interval)
        _Forma.NumericUpDown1.Value = 30
        ' Changing the spinner takes effect at once (30 × 1000 = 30000 ms) and is also saved for
        ' the next start.
        Assert.Equal(30000, _Forma.Timer3.Interval)
        Assert.Equal("30", JK_Rejestry.Rejestr_Odczytaj("Interwal", False))
    End Sub

    <Fact>
    Public Sub Czuwanie_wstrzymuje_i_wznawia()
        Dim _Forma = Uruchom()
        _Forma.TSB_I_FS.Checked = True
        _Forma.TSB_C.PerformClick()
        Assert.False(_Forma.Timer3.Enabled)
        ' With Or, any of the three still being true fails the assertion.
        Assert.False(_Forma.TSB_I_FS.Checked Or _Forma.TSB_I_FS.Enabled Or _Forma.TSB_I_FZ.Enabled)
        Assert.Contains("czuwanie wstrzymane", _Forma.TSL_Status.Text)
        _Forma.TSB_C.PerformClick()
        Assert.True(_Forma.Timer3.Enabled And _Forma.TSB_I_FS.Enabled And _Forma.TSB_I_FZ.Enabled)
        Assert.Equal("Status  - czuwanie ", _Forma.TSL_Status.Text)
    End Sub

    <Fact>
    Public Sub Odliczanie_do_kolejnego_uruchomienia()
        Dim _Forma = Uruchom("20")
        Czekaj(2500)
        ' The pattern accepts 18 or 19 so that the exact moment of the tick relative to the wait
        ' does not matter.
        Assert.Matches("^Kojejne działanie za 1[89] sekund\.$", _Forma.Label_kolejne.Text)
    End Sub

    ''' <summary>
    ''' Needs a window manager. Under Mono, Show on the minimized form raises SizeChanged once more,
    ''' so Visible stays False while the window is back on screen: the state is what is checked.
    ''' </summary>
    <Fact>
    Public Sub Zasobnik_chowa_i_przywraca_okno()
        Dim _Forma = Uruchom()
        _Forma.WindowState = FormWindowState.Minimized
        ' The assertion comes after polling for up to 3000 ms, because hiding on minimize happens
        ' through later window events.
        Czekaj(3000, Function() Not _Forma.Visible)
        Assert.False(_Forma.Visible)
        ' OnMouseDoubleClick is not public, so reflection raises the double-click on the tray
        ' icon.
        _Forma.NotifyIcon1.GetType.GetMethod("OnMouseDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
            Invoke(_Forma.NotifyIcon1, {New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)})
        Czekaj(3000, Function() _Forma.WindowState = FormWindowState.Normal)
        Assert.Equal(FormWindowState.Normal, _Forma.WindowState)
    End Sub

    ''' <summary>The item shows the registry's Run value after each toggle.</summary>
    <Fact>
    Public Sub AutoStart_przelacza_uruchamianie()
        Dim _Forma = Uruchom()
        ' The starting state is read rather than assumed, and the two clicks return the setting to
        ' where it began.
        Dim _Stan As Boolean = _Forma.TSMI_AutoStart.Checked
        _Forma.TSMI_AutoStart.PerformClick()
        Assert.Equal(Not _Stan, _Forma.TSMI_AutoStart.Checked)
        _Forma.TSMI_AutoStart.PerformClick()
        Assert.Equal(_Stan, _Forma.TSMI_AutoStart.Checked)
    End Sub

    ''' <summary>The stored password decrypts back for the login; a plain text decrypts without error.</summary>
    <Fact>
    Public Sub Szyfrowanie_hasla()
        Assert.Equal("Zażółć 1!", JK_Kr(JK_Kr("Zażółć 1!", True, ""), False, ""))
        Assert.NotEqual("Zażółć 1!", JK_Kr("Zażółć 1!", True, ""))
        ' Text that did not come from the True path passes through the False path unchanged.
        Assert.Equal("15.12.2026 10:00:00", JK_Kr("15.12.2026 10:00:00", False, ""))
    End Sub

End Class
