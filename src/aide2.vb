''' <summary>
''' Fenêtre d'aide de la table des captures.
''' </summary>
Public Class aide2
    Inherits System.Windows.Forms.Form

    Public Sub New()
        Text = "Aide"
        ClientSize = New Size(400, 300)
    End Sub
End Class
