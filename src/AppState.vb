Imports System.IO

''' <summary>
''' État partagé entre Form1, bases et AppPaths : licence, mode rubriques, dernier total de
''' résultats lu sur la page et dernière requête SQL.
''' </summary>
Module AppState
    ''' <summary>
    ''' Vrai seulement quand controle a trouvé une clé active pour ce poste.
    ''' </summary>
    Public licence As Boolean
    Public mode_rub As Boolean
    ''' <summary>
    ''' Texte de l'élément SEL-nbresultat lu par verifsuiv.
    ''' </summary>
    Public totalresults As String = ""
    Public query As String = ""

    ''' <summary>
    ''' Échappe un texte placé entre apostrophes dans une requête SQL : barre oblique inverse,
    ''' apostrophe et guillemet reçoivent une barre oblique inverse devant eux.
    ''' </summary>
    Public Function addslashes(ByVal s As String) As String
        If s Is Nothing Then Return ""
        Return s.Replace("\", "\\").Replace("'", "\'").Replace("""", "\""")
    End Function

    ''' <summary>
    ''' Supprime les cookies du navigateur enregistrés dans le dossier Cookies de l'utilisateur.
    ''' </summary>
    Public Sub DeleteCookies()
        Dim dossier As String = Environment.GetFolderPath(Environment.SpecialFolder.Cookies)
        If dossier.Length = 0 OrElse Not Directory.Exists(dossier) Then Exit Sub
        For Each fichier As String In Directory.GetFiles(dossier)
            Try
                File.Delete(fichier)
            Catch ex As IOException
                ' cookie en cours d'utilisation : il reste
            End Try
        Next
    End Sub
End Module
