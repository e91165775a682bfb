Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Attentes qui laissent vivre la boucle de messages, curseur d'attente, archive des données
''' annuaires et masques des pages de fiches lus par bases.depuis_ident.
''' </summary>
Module functions
    Public Const msk_url As String = "title=""https?://[^""]+? nouvelle fenêtre"
    Public Const msk_siret As String = "valeur"">[0-9 ]{14,17}"
    Public Const msk_ape As String = "valeur"">[0-9]{2}\.?[0-9]{2}[A-Z]"
    Public Const msk_salaries As String = "valeur"">[^<]*salari[^<]*"
    Public Const msk_forme As String = "<strong>Forme juridique</strong>\s*<span class=""valeur"">[^<]*</span>"
    Public Const msk_creation As String = "date_creation_entreprise=[0-9/-]+"
    Public Const msk_capital As String = "<strong>Capital social</strong>\s*<span class=""valeur"">[^<]*</span>"
    Public Const msk_dirigeants As String = "<strong>Principaux dirigeants</strong>\s*<span class=""valeur"">(.|\n)*?</span>"
    Public Const msk_caht As String = "<strong>Chiffre d&#039;affaires \(CA\)</strong>\s*<span class=""valeur"">[^<]*</span>"
    Public Const msk_ebe As String = "<strong>Excédent brut d&#039;exploitation \(EBE\)</strong>\s*<span class=""valeur"">[^<]*</span>"
    Public Const msk_resultat As String = "<strong>Résultat net</strong>\s*<span class=""valeur"">[^<]*</span>"

    ''' <summary>
    ''' Attend que le navigateur ait fini de charger sa page, au plus secondes secondes.
    ''' </summary>
    Public Sub Delaycompleted(ByVal navigateur As WebBrowser, ByVal secondes As Double)
        Dim fin As DateTime = Now.AddSeconds(secondes)
        Do
            Application.DoEvents()
            If Not navigateur.IsBusy And navigateur.ReadyState = WebBrowserReadyState.Complete Then Exit Do
            Threading.Thread.Sleep(10)
        Loop While Now <= fin
    End Sub

    ''' <summary>
    ''' Attend secondes secondes en traitant les messages ; origine sert à la trace console.
    ''' </summary>
    Public Sub Delay(ByVal secondes As Double, ByVal origine As String)
        If AppPaths.loquace Then Console.WriteLine("delay " & secondes & " : " & origine)
        Dim fin As DateTime = Now.AddSeconds(secondes)
        While Now <= fin
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    Public Sub attente()
        Application.UseWaitCursor = True
        Cursor.Current = Cursors.WaitCursor
    End Sub

    Public Sub fini()
        Application.UseWaitCursor = False
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Range ann_data.sql dans ann_data.zip, à côté de lui dans mesdocs.
    ''' </summary>
    Public Sub ZipData()
        Dim archive As String = AppPaths.mesdocs & "\ann_data.zip"
        If File.Exists(archive) Then File.Delete(archive)
        Using zip As ZipArchive = ZipFile.Open(archive, ZipArchiveMode.Create)
            zip.CreateEntryFromFile(AppPaths.mesdocs & "\ann_data.sql", "ann_data.sql")
        End Using
    End Sub

    ''' <summary>
    ''' Ferme le programme d'annuaire inversé, relancé ensuite par relance_inverse.
    ''' </summary>
    Public Sub close_inverse()
        For Each p As Process In Process.GetProcessesByName("inverse")
            p.CloseMainWindow()
        Next
    End Sub

    Public Sub relance_inverse()
        Process.Start(Application.StartupPath & "\inverse.exe")
    End Sub
End Module
