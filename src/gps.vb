''' <summary>
''' Fenêtre de carte : son navigateur WBG affiche l'adresse demandée par bases.
''' </summary>
Public Class gps
    Inherits System.Windows.Forms.Form

    Friend WithEvents WBG As WebBrowser

    Public Sub New()
        WBG = New WebBrowser With {.Dock = DockStyle.Fill}
        Controls.Add(WBG)
        Text = "Google Maps"
        ClientSize = New Size(1000, 700)
    End Sub
End Class
