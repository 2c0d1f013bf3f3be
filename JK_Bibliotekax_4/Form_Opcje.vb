''' <summary>
''' The options window: a grid of the program's settings and the Optima connection values, name
''' and value. Zapisz writes each value to the registry under the name the program reads.
''' </summary>
Public Class Form_Opcje
    Inherits Form

    ''' <summary>The Optima connection values, each a {registry name, label} pair.</summary>
    Private Shared ReadOnly _Polaczenie As String()() = {
        New String() {"Nakladka_Operator", "Operator Optimy"},
        New String() {"Nakladka_Haslo", "Hasło operatora"},
        New String() {"Serwer_Baza", "Baza firmy"},
        New String() {"Sciezka_Optima", "Folder Optimy"}}

    Public DGV_Opcje As New DataGridView
    Public WithEvents BT_Zapisz As New Button With {.Text = "Zapisz", .DialogResult = DialogResult.OK}
    Private ReadOnly _Forma As Form_Pusta

    Sub New(ByVal _Forma As Form_Pusta)
        Me._Forma = _Forma
        Text = "Opcje"
        StartPosition = FormStartPosition.Manual
        ClientSize = New Size(600, 400)
        DGV_Opcje.SetBounds(12, 12, 576, 347)
        DGV_Opcje.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        DGV_Opcje.AllowUserToAddRows = False
        DGV_Opcje.RowHeadersVisible = False
        DGV_Opcje.Columns.Add("Klucz", "Klucz")
        DGV_Opcje.Columns.Add("Ustawienie", "Ustawienie")
        DGV_Opcje.Columns.Add("Wartosc", "Wartość")
        DGV_Opcje.Columns(0).Visible = False
        DGV_Opcje.Columns(1).ReadOnly = True
        DGV_Opcje.Columns(1).Width = 300
        DGV_Opcje.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Dim BT_Anuluj As New Button With {.Text = "Anuluj", .DialogResult = DialogResult.Cancel}
        BT_Zapisz.SetBounds(432, 367, 75, 23)
        BT_Anuluj.SetBounds(513, 367, 75, 23)
        BT_Zapisz.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        BT_Anuluj.Anchor = BT_Zapisz.Anchor
        CancelButton = BT_Anuluj
        Controls.AddRange({DGV_Opcje, BT_Zapisz, BT_Anuluj})
    End Sub

    ''' <summary>Fills the grid from the registry and shows the window modally.</summary>
    Public Function Pokaz() As DialogResult
        DGV_Opcje.Rows.Clear()
        For Each _Parametr As String() In _Forma.DGV_Par_Dodatkowe
            DGV_Opcje.Rows.Add(_Parametr(0), _Parametr(0), JK_Rejestry.Rejestr_Odczytaj(_Parametr(0), False))
        Next
        For Each _Parametr In _Polaczenie
            Dim _Wartosc As String = JK_Rejestry.Rejestr_Odczytaj(_Parametr(0), False)
            If _Parametr(0) = "Nakladka_Haslo" Then _Wartosc = JK_Kr(_Wartosc, False, "")
            DGV_Opcje.Rows.Add(_Parametr(0), _Parametr(1), _Wartosc)
        Next
        Return ShowDialog()
    End Function

    ''' <summary>The password is stored encrypted, as the login decrypts it.</summary>
    Private Sub BT_Zapisz_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BT_Zapisz.Click
        DGV_Opcje.EndEdit()
        For Each _Wiersz As DataGridViewRow In DGV_Opcje.Rows
            Dim _Wartosc As String = CStr(_Wiersz.Cells(2).Value) & ""
            If _Wiersz.Cells(0).Value = "Nakladka_Haslo" Then _Wartosc = JK_Kr(_Wartosc, True, "")
            JK_Rejestry.Rejestr_Zapisz(_Wiersz.Cells(0).Value, _Wartosc, False)
        Next
    End Sub

End Class
