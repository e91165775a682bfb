''' <summary>
''' Fenêtre « À propos » : titre, version et description lus dans My.Application.Info.
''' </summary>
Public Class AboutBox
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelTitre As Label
    Friend WithEvents LabelVersion As Label
    Friend WithEvents LabelDescription As Label
    Friend WithEvents OKButton As Button

    ''' <summary>
    ''' Builds every control in code at fixed positions inside a 384 by 170 client area, and leaves
    ''' their text empty until Load fills it.
    ''' </summary>
    Public Sub New()
        LabelTitre = New Label With {.Location = New Point(12, 12), .AutoSize = True}
        LabelVersion = New Label With {.Location = New Point(12, 40), .AutoSize = True}
        LabelDescription = New Label With {.Location = New Point(12, 68), .Size = New Size(360, 60)}
        ' In a modal dialog, DialogResult.OK lets this button close the form. AcceptButton below
        ' also makes Enter press it.
        OKButton = New Button With {.Text = "OK", .Location = New Point(297, 135), .DialogResult = DialogResult.OK}
        Controls.AddRange(New Control() {LabelTitre, LabelVersion, LabelDescription, OKButton})
        AcceptButton = OKButton
        ClientSize = New Size(384, 170)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
    End Sub

    Private Sub AboutBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The caption uses Title and the first label uses ProductName, so the two can differ.
        Text = "À propos de " & My.Application.Info.Title
        LabelTitre.Text = My.Application.Info.ProductName
        LabelVersion.Text = "Version " & My.Application.Info.Version.ToString
        LabelDescription.Text = My.Application.Info.Description
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        ' Close also ends the form when it is shown without ShowDialog.
        Close()
    End Sub
End Class
