''' <summary>A small window for the state of a long task.</summary>
Public Class JK_Form_Status
    Inherits Form

    Sub New()
        Text = "Status"
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(300, 60)
    End Sub

End Class
