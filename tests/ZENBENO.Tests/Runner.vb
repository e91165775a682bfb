Imports System.Reflection
Imports MySql.Data.MySqlClient

''' <summary>
''' Ouvre Form1 par l'instance par défaut que le programme montre au démarrage, lance chaque test
''' sur le fil de l'interface et compte les réussites et les échecs. Les boîtes modales du
''' programme sont traitées par Dialogues.
''' </summary>
Module Runner
    Public F As Form1
    ''' <summary>Heure du serveur à l'ouverture de Form1, pour ne lire que les erreurs de ce passage.</summary>
    Public Debut As String
    Private reussis, echecs As Integer

    <STAThread>
    Sub Main(args As String())
        Dialogues.Demarrer()
        If args.Length = 2 AndAlso args(0) = "--enfant" Then
            ' Scénario qui finit par End (fermeture, Quitter) : il tourne dans son propre processus.
            Ouvrir()
            Fermeture.Scenario(args(1))
            Return
        End If
        Ouvrir()
        For Each t In ListeTests.Liste()
            If args.Length > 0 AndAlso Not args.Any(Function(a) t.Key.Contains(a)) Then Continue For
            Dim debut = Now
            Try
                t.Value.Invoke()
                reussis += 1
                Console.WriteLine("ok    " & t.Key & " (" & CInt((Now - debut).TotalSeconds) & " s)")
            Catch ex As Exception
                echecs += 1
                Console.WriteLine("ECHEC " & t.Key & " : " & ex.Message)
                Console.WriteLine("      boîtes vues : " & String.Join(" || ", Dialogues.Vus.Skip(Math.Max(0, Dialogues.Vus.Count - 5))))
            End Try
            Dialogues.Reponses.Clear()
        Next
        Console.WriteLine(reussis & " passed, " & echecs & " failed")
        Environment.Exit(If(echecs = 0, 0, 1))
    End Sub

    Sub Ouvrir()
        Debut = CStr(Sql("SELECT DATE_FORMAT(NOW(), '%Y-%m-%d %H:%i:%s')"))
        F = Global.ZENBENO.My.MyProject.Forms.Form1
        F.Show()
        Attendre(Function() F.btnrech.Enabled, 60, "fin de Form1_Load")
    End Sub

    ''' <summary>Fait tourner la boucle de messages jusqu'à ce que la condition soit vraie.</summary>
    Sub Attendre(condition As Func(Of Boolean), secondes As Double, quoi As String)
        Dim fin = Now.AddSeconds(secondes)
        While Not condition()
            If Now > fin Then Throw New Exception("délai dépassé : " & quoi)
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Sub Pause(secondes As Double)
        Dim fin = Now.AddSeconds(secondes)
        While Now < fin
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>Clic sur un bouton, même caché : le Click et ses Handles comme pour l'utilisateur.</summary>
    Sub Cliquer(bouton As Button)
        GetType(Button).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(bouton, {EventArgs.Empty})
    End Sub

    Sub Verifier(condition As Boolean, message As String)
        If Not condition Then Throw New Exception(message)
    End Sub

    Sub Egal(attendu As Object, obtenu As Object, quoi As String)
        If Not Object.Equals(attendu, obtenu) Then Throw New Exception(quoi & " : attendu «" & CStr(attendu) & "», obtenu «" & CStr(obtenu) & "»")
    End Sub

    ''' <summary>Valeur d'un champ privé d'un objet du programme.</summary>
    Function Champ(o As Object, nom As String) As Object
        Dim t = o.GetType()
        While t IsNot Nothing
            Dim fi = t.GetField(nom, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public)
            If fi IsNot Nothing Then Return fi.GetValue(o)
            t = t.BaseType
        End While
        Throw New MissingFieldException(o.GetType().Name, nom)
    End Function

    ''' <summary>Première valeur d'une requête sur la base du stand-in serveur.</summary>
    Function Sql(requete As String) As Object
        Using cnx As New MySqlConnection("DATABASE=zenbeno_db;SERVER=db.zenbeno.example;uid=YOUR_DB_USER;password=YOUR_DB_PASSWORD")
            cnx.Open()
            Return New MySqlCommand(requete, cnx).ExecuteScalar()
        End Using
    End Function

    ''' <summary>Fait tourner l'étape sans la table nommée, remise en place ensuite.</summary>
    Sub SansTable(table As String, etape As Action)
        Sql("RENAME TABLE " & table & " TO " & table & "_sauve")
        Try
            etape()
        Finally
            Sql("RENAME TABLE " & table & "_sauve TO " & table)
        End Try
    End Sub

    Function Donnees(fichier As String) As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Zenbeno_data", fichier)
    End Function

    Function Lire(chemin As String) As String()
        Return File.ReadAllLines(chemin, Text.Encoding.GetEncoding(1252))
    End Function

    ''' <summary>Adresses notées par les commandes stand-in du navigateur et d'Explorer.</summary>
    Function PagesOuvertes() As String
        Dim journal = Environment.GetEnvironmentVariable("ZENBENO_PAGES")
        Return If(File.Exists(journal), File.ReadAllText(journal), "")
    End Function
End Module

''' <summary>
''' Répond aux boîtes modales : MsgBox (bouton demandé ou premier bouton), InputBox (texte
''' demandé) et boîtes de fichier (chemin demandé, sinon Annuler). Chaque boîte vue est notée.
''' </summary>
Module Dialogues
    Public ReadOnly Reponses As New Queue(Of String)
    Public ReadOnly Vus As New List(Of String)
    Private ReadOnly traitees As New HashSet(Of Form)
    Private WithEvents minuteur As Timer

    Sub Demarrer()
        minuteur = New Timer With {.Interval = 100}
        minuteur.Start()
    End Sub

    Function Vu(texte As String) As Boolean
        Return Vus.Any(Function(v) v.Contains(texte))
    End Function

    Private Sub minuteur_Tick(sender As Object, e As EventArgs) Handles minuteur.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.Modal AndAlso f.Visible AndAlso traitees.Add(f) Then Repondre(f)
        Next
    End Sub

    Private Sub Repondre(f As Form)
        Dim suivante = If(Reponses.Count > 0, Reponses.Peek(), "")
        Select Case f.GetType().Name
            Case "MessageBoxForm"
                Vus.Add(f.Text & " | " & CStr(Champ(f, "msgbox_text")))
                Dim boutons = CType(Champ(f, "buttons"), Button()).Where(Function(b) b IsNot Nothing)
                Dim choix = boutons.FirstOrDefault(Function(b) b.DialogResult.ToString() = suivante)
                If choix IsNot Nothing Then Reponses.Dequeue() Else choix = boutons.First()
                choix.PerformClick()
            Case "DialogForm"
                Dim dialogue = Champ(f, "owner")
                Vus.Add("fichier | " & CType(dialogue, FileDialog).Filter)
                If Reponses.Count > 0 Then
                    CType(Champ(dialogue, "fileNameComboBox"), ComboBox).Text = Reponses.Dequeue()
                    CType(Champ(dialogue, "openSaveButton"), Button).PerformClick()
                Else
                    CType(Champ(dialogue, "cancelButton"), Button).PerformClick()
                End If
            Case Else
                Vus.Add(f.Text)
                Dim saisie = Descendants(f).OfType(Of TextBox)().FirstOrDefault()
                If saisie IsNot Nothing AndAlso Reponses.Count > 0 Then saisie.Text = Reponses.Dequeue()
                Dim ok = Descendants(f).OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = DialogResult.OK OrElse b.Text = "OK")
                If ok IsNot Nothing Then ok.PerformClick() Else f.Close()
        End Select
    End Sub

    Private Function Descendants(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(Descendants(x)))
    End Function
End Module
