''' <summary>
''' The base form of the maker's programs: a status strip at the bottom with the status text and
''' the "Ustawienia" menu (options window, AutoStart), and the program's settings.
''' </summary>
Public Class Form_Pusta
    Inherits Form

    Public TSL_Status As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
    Public WithEvents TSMI_Opcje As New ToolStripMenuItem("Opcje...")
    Public WithEvents TSMI_AutoStart As New ToolStripMenuItem("AutoStart") With {.Visible = False}
    Public _Form_Opcje As New Form_Opcje(Me)

    ''' <summary>The program's own settings, each a {label, default value} pair.</summary>
    Public DGV_Par_Dodatkowe As New ArrayList
    Public _Wspolpraca_Z_Optima As Boolean
    Public _Sprawdzac_Wersje As Boolean

    Private Const _Klucz_Run As String = "Software\Microsoft\Windows\CurrentVersion\Run"

    Sub New()
        Dim _Status As New StatusStrip
        Dim _Menu As New ToolStripDropDownButton("Ustawienia")
        _Menu.DropDownItems.AddRange({TSMI_Opcje, TSMI_AutoStart})
        _Status.Items.AddRange({TSL_Status, _Menu})
        Controls.Add(_Status)
    End Sub

    ''' <summary>
    ''' Writes the default of each setting that the registry lacks. Where the program works with
    ''' Optima and the connection values are missing, the options window asks for them. Tag is
    ''' True when the program may go on.
    ''' </summary>
    Public Sub Ustal_Connection(ByVal _Forma As Form, ByVal _Moduly As String, ByVal _Pytaj As Boolean)
        For Each _Parametr As String() In DGV_Par_Dodatkowe
            If Not JK_Rejestry.Rejestr_Czy_jest(_Parametr(0), False) Then JK_Rejestry.Rejestr_Zapisz(_Parametr(0), _Parametr(1), False)
        Next
        If _Wspolpraca_Z_Optima And _Pytaj And Not Czy_Polaczenie() Then _Form_Opcje.Pokaz()
        _Forma.Tag = Not _Wspolpraca_Z_Optima OrElse Czy_Polaczenie()
    End Sub

    Private Function Czy_Polaczenie() As Boolean
        Return {"Nakladka_Operator", "Serwer_Baza", "Sciezka_Optima"}.All(Function(n) JK_Rejestry.Rejestr_Odczytaj(n, False) <> "")
    End Function

    Private Sub TSMI_Opcje_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_Opcje.Click
        _Form_Opcje.Pokaz()
    End Sub

    Private Function Czy_AutoStart() As Boolean
        Using _Klucz = Registry.CurrentUser.CreateSubKey(_Klucz_Run)
            Return _Klucz.GetValue(Application.ProductName) IsNot Nothing
        End Using
    End Function

    Private Sub Form_Pusta_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        TSMI_AutoStart.Checked = Czy_AutoStart()
    End Sub

    ''' <summary>Starts the program with the user's session, or stops it doing so.</summary>
    Private Sub TSMI_AutoStart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_AutoStart.Click
        Dim _Wlaczony As Boolean = Czy_AutoStart()
        Using _Klucz = Registry.CurrentUser.CreateSubKey(_Klucz_Run)
            If _Wlaczony Then
                _Klucz.DeleteValue(Application.ProductName)
            Else
                _Klucz.SetValue(Application.ProductName, """" & Application.ExecutablePath & """")
            End If
        End Using
        TSMI_AutoStart.Checked = Czy_AutoStart()
    End Sub

End Class
