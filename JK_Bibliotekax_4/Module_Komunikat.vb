''' <summary>
''' Builds a fixed-size modal dialog with a label and an OK button on each call and returns what
''' ShowDialog gives: OK from the button or Enter, Cancel if closed from the title bar, or
''' _Wynik_Domyslny if the timer fires first. The Using block disposes the form, its controls and
''' the timer when the function returns.
''' </summary>
Public Module Module_Komunikat

    ''' <summary>
    ''' A modal message with an OK button; "|" in the text breaks the line. After _Sekundy seconds
    ''' the window closes by itself with _Wynik_Domyslny, so an unattended run goes on.
    ''' </summary>
    Public Function JK_Komunikat(ByVal _Ikona As Integer, ByVal _Sekundy As Integer, ByVal _Tytul As String, ByVal _Tresc As String,
                                 ByVal _Tresc_Dodatkowa As String, ByVal _Przyciski As Integer, ByVal _Tekst_Pola As String, ByVal _Styl As Integer,
                                 ByVal _Na_Wierzchu As Boolean, ByVal _Lewy As Integer, ByVal _Wynik_Domyslny As DialogResult, ByVal _Gorny As Integer,
                                 ByVal _Dzwiek As String, ByVal _Czcionka As Integer) As DialogResult
        Using _Okno As New Form, _Tekst As New Label, _OK As New Button, _Zegar As New Timer
            _Okno.Text = _Tytul
            _Okno.FormBorderStyle = FormBorderStyle.FixedDialog
            _Okno.StartPosition = FormStartPosition.CenterScreen
            _Okno.MinimizeBox = False
            _Okno.MaximizeBox = False
            _Okno.TopMost = _Na_Wierzchu
            _Okno.ClientSize = New Size(360, 130)
            _Tekst.Text = _Tresc.Replace("|", vbCrLf)
            _Tekst.SetBounds(12, 12, 336, 80)
            _OK.Text = "OK"
            _OK.DialogResult = DialogResult.OK
            _OK.SetBounds(273, 98, 75, 23)
            ' AcceptButton lets Enter press OK, so the dialog can be closed from the keyboard.
            _Okno.AcceptButton = _OK
            _Okno.Controls.AddRange({_Tekst, _OK})
            ' Zero or a negative count starts no timer, so the dialog waits for the user; a count
            ' of 10 gives an interval of 10000 ms.
            If _Sekundy > 0 Then
                _Zegar.Interval = _Sekundy * 1000
                ' Setting DialogResult on a form shown with ShowDialog closes it, and ShowDialog
                ' then returns that value. The timer is disposed with the Using block, so it
                ' cannot tick into a later window.
                AddHandler _Zegar.Tick, Sub() _Okno.DialogResult = _Wynik_Domyslny
                _Zegar.Start()
            End If
            Return _Okno.ShowDialog
        End Using
    End Function

End Module
