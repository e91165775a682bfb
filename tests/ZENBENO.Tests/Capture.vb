''' <summary>
''' Captures par le navigateur de Form1 sur l'annuaire stand-in : mot-clé, rubriques, Pages
''' Blanches, arrêt, RAZ et relance de la pagination.
''' </summary>
Module Capture
    ''' <summary>
    ''' First throws when no row of lvdept has exactly this text, so an unknown department code
    ''' fails the test at once instead of leaving a box unchecked.
    ''' </summary>
    Private Function Dept(code As String) As ListViewItem
        Return F.lvdept.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = code)
    End Function

    ''' <summary>
    ''' Reads collecte.txt again at each call, so every check sees the file written by the latest
    ''' capture.
    ''' </summary>
    Private Function Capture() As String()
        Return Lire(Donnees("collecte.txt"))
    End Function

    ''' <summary>Nombre de fiches de collecte.txt : une ligne par activité, un ident par fiche.</summary>
    Private Function Fiches() As Integer
        ' Skips the header and counts the distinct values of the twelfth tab-separated column
        ' (index 11). A listing with two activities writes two lines with the same ident, so 10
        ' listings, three of them with two activities, give 13 lines but a count of 10.
        Return Capture().Skip(1).Select(Function(l) l.Split(vbTab(0))(11)).Distinct().Count()
    End Function

    ''' <summary>Attend la fin de la capture (message puis table des captures) et referme la table.</summary>
    Private Sub AttendreTable(message As String)
        ' Waits until the end message has been seen and the bases form is visible. The limit of
        ' 180 is far above the 20 used for single page loads, because a capture goes through
        ' several result pages.
        Attendre(Function() Dialogues.Vu(message) AndAlso Global.ZENBENO.My.MyProject.Forms.bases.Visible, 180, "table des captures après la capture")
    End Sub

    Private Sub FermerTable()
        ' The Yes answer is queued before Close so that any dialog raised while the table closes
        ' is answered. Vus is cleared afterwards so that a later Dialogues.Vu check cannot match a
        ' message from this capture.
        Dialogues.Reponses.Enqueue("Yes")
        Global.ZENBENO.My.MyProject.Forms.bases.Close()
        F.WindowState = FormWindowState.Normal
        Dialogues.Vus.Clear()
    End Sub

    ''' <summary>
    ''' Sets the fields one step at a time so that each check is reached in turn: a one-letter
    ''' keyword, a keyword with no department, Pages Blanches with no postcode, then a postcode with
    ''' no name or street.
    ''' </summary>
    Sub ChampsVides()
        F.txtrub.Text = "a"
        Cliquer(F.btnrech)
        Verifier(Dialogues.Vu("entrez un mot-clé"), "mot-clé trop court")
        F.txtrub.Text = "plombiers"
        Cliquer(F.btnrech)
        Verifier(Dialogues.Vu("Sélectionnez une région/départements"), "aucun département")
        F.txtcp.Text = ""
        Cliquer(F.btnrech2)
        Verifier(Dialogues.Vu("Choisissez un code postal ou une ville"), "Pages Blanches sans code postal")
        F.txtcp.Text = "33000"
        Cliquer(F.btnrech2)
        Verifier(Dialogues.Vu("Combinaison obligatoire"), "Pages Blanches sans nom ni rue")
        F.txtcp.Text = ""
        ' The button still reads TROUVER, which shows that none of the refused clicks started a
        ' search.
        Egal("TROUVER", F.btnrech.Text, "rien n'est lancé")
        Dialogues.Vus.Clear()
    End Sub

    Sub SansResultat()
        F.txtrub.Text = "restaurant"
        ' A five-digit code is read as a postcode; a two-character code such as 33 is read as a
        ' department prefix.
        Dept("75002").Checked = True
        Cliquer(F.btnrech)
        Egal("TROUVER", F.btnrech.Text, "pas de LANCER sans résultat")
        Verifier(F.Browser.DocumentText.Contains("introuvable"), "page introuvable")
        ' A zero count must leave the button at TROUVER and produce no cap.sql file. The
        ' department is unchecked afterwards so the next test starts with none checked.
        Verifier(Not File.Exists(Donnees("cap.sql")), "rien de capturé")
        Dept("75002").Checked = False
    End Sub

    Sub MotCle()
        ' Emptying data2 makes the COUNT and mail queries below see only the rows from this
        ' capture.
        Sql("DELETE FROM data2")
        ' Seeds an address for ident 33100102. The check after the capture expects column index 7
        ' of the Martin Plomberie line to be empty, so this address must be left out. The row is
        ' deleted once the capture ends.
        Sql("INSERT INTO telsmails (tel, email, ident) VALUES ('0556972002', 'boutique@solocal.com', '33100102')")
        F.txtrub.Text = "plombiers"
        Dept("33").Checked = True
        ' The first click fills and sends the site form and reads the result count, which turns
        ' the button into LANCER. The second click starts the capture.
        Cliquer(F.btnrech)
        Egal("LANCER", F.btnrech.Text, "TROUVER a lu le nombre de résultats")
        ' The search form uses GET, so the typed keyword and department appear in the resulting
        ' URL query.
        Verifier(F.Browser.Url.Query.Contains("quoiqui=plombiers") AndAlso F.Browser.Url.Query.Contains("ou=33"), "formulaire du site rempli et envoyé : " & F.Browser.Url.ToString())
        Cliquer(F.btnrech)
        AttendreTable("capture Pages Jaunes terminée (VERSION D'ESSAI")
        Sql("DELETE FROM telsmails WHERE email = 'boutique@solocal.com'")
        Dim lignes = Capture()
        Egal("", lignes.First(Function(l) l.StartsWith("Martin Plomberie" & vbTab)).Split(vbTab(0))(7), "adresse boutique@solocal.com écartée")
        Verifier(lignes(0).StartsWith("Nom" & vbTab & "adresse" & vbTab & "cp" & vbTab & "ville" & vbTab & "tel"), "en-tête")
        Dim plomberie = lignes.First(Function(l) l.StartsWith("Plomberie Bordelaise" & vbTab))
        ' Tabs are replaced by pipes so the whole row is compared as one string. The columns run:
        ' name, street, postcode, town, three phone numbers, e-mail, listing URL /pros/<ident>,
        ' activity, an empty column, ident.
        Egal("Plomberie Bordelaise|14 cours de l'Intendance|33000|Bordeaux|0556441201|0556441299|0612457801|plomberie.bordelaise@example.fr|https://www.pagesjaunes.fr/pros/33100101|Plombiers||33100101|",
             plomberie.Replace(vbTab, "|"), "fiche écrite par collectedata3, e-mail de telsmails")
        Verifier(lignes.Any(Function(l) l.StartsWith("Plomberie Bordelaise" & vbTab) AndAlso l.Contains(vbTab & "Chauffagistes" & vbTab)), "une ligne par activité")
        ' The file holds 20 distinct idents, while data2 must hold the 27 distinct phone numbers
        ' from all three result pages. With ten results per page, 27 results give (27 + 9) \ 10 =
        ' 3 pages.
        Egal(20, Fiches(), "20 fiches dans le fichier en version d'essai")
        Egal(lignes.Length, Lire(Donnees("collecte.csv")).Length, "collecte.csv")
        Egal(String.Join("|", lignes), String.Join("|", Lire(Donnees("sauve.txt"))), "sauve.txt")
        Egal(27L, CLng(Sql("SELECT COUNT(DISTINCT tel) FROM data2 WHERE cp LIKE '33%' AND date = CURDATE()")), "les 27 fiches des 3 pages dans data2")
        Egal("plomberie.bordelaise@example.fr", Sql("SELECT mail FROM data2 WHERE tel = '0556441201' AND cat = 'Plombiers'"), "e-mail dans data2")
        ' Counts only errors rows dated from Debut onward, so errors from earlier tests do not
        ' count.
        Egal(0L, CLng(Sql("SELECT COUNT(*) FROM errors WHERE jour >= '" & Debut & "'")), "capture et compteur sans erreur")
        Egal(0, F.lvdept.CheckedItems.Count, "départements décochés à la fin")
        FermerTable()
    End Sub

    Sub DeuxDepartements()
        ' data2 absente : l'échec de l'envoi groupé de chaque page est rapporté dans errors.
        Sql("DELETE FROM errors WHERE proc = 'collectedata3'")
        SansTable("data2", Sub()
                               F.txtrub.Text = "electriciens"
                               Dept("13").Checked = True
                               Dept("33").Checked = True
                               Cliquer(F.btnrech)
                               Egal("LANCER", F.btnrech.Text, "TROUVER sur le premier département")
                               Cliquer(F.btnrech)
                               AttendreTable("capture Pages Jaunes terminée")
                           End Sub)
        Verifier(CLng(Sql("SELECT COUNT(*) FROM errors WHERE proc = 'collectedata3' AND message LIKE '%data2%'")) > 0, "échec d'insertion dans data2 rapporté")
        ' Takes the first two digits of the postcode column (index 2) and keeps distinct sorted
        ' values. "13,33" shows that both departments reached the file even though every data2
        ' insert failed.
        Dim cps = Capture().Skip(1).Select(Function(l) l.Split(vbTab(0))(2).Substring(0, 2)).Distinct().OrderBy(Function(c) c)
        Egal("13,33", String.Join(",", cps), "les deux départements capturés l'un après l'autre")
        FermerTable()
    End Sub

    Sub ArretRazRelance()
        ' Départements d'une seule page : l'arrêt pendant 75002 finit la capture sans chercher 75011.
        F.txtrub.Text = "restaurants"
        For Each d In {"75001", "75002", "75011"}
            Dept(d).Checked = True
        Next
        Cliquer(F.btnrech)
        Cliquer(F.btnrech)
        Dim vus As New HashSet(Of String)
        ' Polls every 50 ms and records each value shown in deptencourstxt. It clicks stop once
        ' 75002 has been seen, and only while btnarret is visible. The recorded set then proves
        ' that 75011 never appeared.
        Dim suivre As New Timer With {.Interval = 50}
        AddHandler suivre.Tick, Sub()
                                    vus.Add(Champ(F, "deptencourstxt"))
                                    If vus.Contains("75002") AndAlso F.btnarret.Visible Then Cliquer(F.btnarret)
                                End Sub
        suivre.Start()
        AttendreTable("capture Pages Jaunes terminée")
        suivre.Stop()
        Verifier(vus.Contains("75002") AndAlso Not vus.Contains("75011"), "arrêt pendant 75002, 75011 jamais cherché")
        Egal(0, F.lvdept.CheckedItems.Count, "départements décochés")
        FermerTable()

        F.txtrub.Text = "plombiers"
        Dept("33").Checked = True
        Cliquer(F.btnrech)
        Egal("LANCER", F.btnrech.Text, "TROUVER")
        Cliquer(F.btnrech)
        ' Le clic d'arrêt part d'un minuteur, qui tourne aussi pendant les attentes de la capture.
        Dim arreter As New Timer With {.Interval = 50}
        ' The timer stops itself before clicking, so only one stop click is sent. Waiting until
        ' tbcompte reaches 10 matches one full page of ten results, which the check of 10 listings
        ' relies on.
        AddHandler arreter.Tick, Sub()
                                     If Val(F.tbcompte.Text) < 10 Then Return
                                     arreter.Stop()
                                     Cliquer(F.btnarret)
                                 End Sub
        arreter.Start()
        AttendreTable("capture Pages Jaunes terminée")
        Egal(10, Fiches(), "capture arrêtée après la page 1")
        FermerTable()

        F.txtrub.Text = "plombiers"
        ' RAZ must clear the keyword, reset the counter to 0, restore TROUVER and navigate back to
        ' the home path /.
        Cliquer(F.ResetButton)
        Egal("", F.txtrub.Text, "RAZ vide le mot-clé")
        Egal("0", F.tbcompte.Text, "RAZ remet le compteur")
        Egal("TROUVER", F.btnrech.Text, "RAZ remet TROUVER")
        Egal("/", F.Browser.Url.AbsolutePath, "RAZ revient à l'accueil")

        F.txtrub.Text = "plombiers"
        ' Opens page 1 of the Gironde search directly. Only quoiqui, ou, page and the filtres keys
        ' are read by the site; the other parameters are carried over into the pagination links.
        F.Browser.Navigate("https://www.pagesjaunes.fr/annuaire/chercherlespros?quoiqui=plombiers&ou=33&idOu=D033&proximite=0&carte=0")
        Attendre(Function() Not F.Browser.IsBusy AndAlso F.Browser.Document IsNot Nothing, 20, "page 1")
        ' OnMouseUp is protected, so it is called through reflection to simulate a left click on
        ' the counter. That click is expected to move the site to page 2 of 3.
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(F.tbcompte, {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
        Attendre(Function() F.Browser.Url.Query.Contains("page=2") AndAlso Not F.Browser.IsBusy, 20, "relance vers la page 2")
        Verifier(F.Browser.Document.GetElementById("SEL-compteur").InnerText.Contains("Page 2 / 3"), "page 2 chargée")
    End Sub

    Sub Rubriques()
        ' Table cat vide : le mode rubriques s'ouvre sur une liste vide et relâche suspend.
        Sql("RENAME TABLE cat TO cat_sauve")
        Sql("CREATE TABLE cat LIKE cat_sauve")
        Try
            Cliquer(F.btnmode)
        Finally
            Sql("DROP TABLE cat")
            Sql("RENAME TABLE cat_sauve TO cat")
        End Try
        ' The mode must open on an empty list and must release AppPaths.suspend, even though no
        ' rubric was loaded.
        Egal("0 rubriques", F.sousrublist.Columns(0).Text, "liste vide")
        Verifier(Not AppPaths.suspend, "suspend relâché")
        Cliquer(F.btnmode)
        Cliquer(F.btnmode)
        Verifier(AppState.mode_rub, "mode rubriques")
        Dim libelles = F.sousrublist.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToList()
        Egal(libelles.Count & " rubriques", F.sousrublist.Columns(0).Text, "nombre de rubriques")
        Verifier(libelles.Contains("Électriciens") AndAlso libelles.Contains("Boulangeries-pâtisseries"), "rubriques accentuées")
        Verifier(Not libelles.Any(Function(l) l = "" OrElse l.Contains("?") OrElse l.StartsWith("C1") OrElse l.StartsWith("C3")), "filtre de chargerubriques")
        ' Comparing the list with its own sorted copy proves the alphabetical order, whatever the
        ' number of rubrics.
        Egal(String.Join("|", libelles.OrderBy(Function(l) l)), String.Join("|", libelles), "ordre alphabétique")

        F.txtrub2.Text = "Plomb"
        Cliquer(F.btncherche)
        Egal("Plombiers", String.Join(",", F.sousrublist.CheckedItems.Cast(Of ListViewItem)().Select(Function(i) i.Text)), "comme « Plomb »")
        F.txtrub2.Text = "iers"
        GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(F.txtrub2, {New KeyEventArgs(Keys.Enter)})
        ' The checked labels are sorted before joining, so the result does not depend on the order
        ' of items in the list.
        Egal("Plombiers,Serruriers", String.Join(",", F.sousrublist.CheckedItems.Cast(Of ListViewItem)().Select(Function(i) i.Text).OrderBy(Function(t) t)), "Entrée coche les rubriques en « iers » et décoche les autres")
        ' "Plomb" is searched again so that only Plombiers is checked when the capture starts,
        ' which the Plomberie Bordelaise check below depends on.
        F.txtrub2.Text = "Plomb"
        Cliquer(F.btncherche)

        Dept("33").Checked = True
        Dept("69").Checked = True
        Verifier(Dialogues.Vu("un seul département à la fois en mode rubriques"), "un seul département")
        ' The second checked department raises the message and is not kept, so exactly one box
        ' stays checked.
        Egal(1, F.lvdept.CheckedItems.Count, "69 refusé")

        Cliquer(F.btnrech)
        AttendreTable("capture Pages Jaunes terminée")
        Verifier(Capture().Skip(1).All(Function(l) l.Contains(vbTab & "33")), "fiches de la Gironde")
        Verifier(Capture().Any(Function(l) l.StartsWith("Plomberie Bordelaise" & vbTab)), "rubrique Plombiers capturée")
        FermerTable()
        Cliquer(F.btnmode)
        Verifier(Not AppState.mode_rub, "retour au mode mot-clé")
    End Sub

    Sub PagesBlanches()
        ' Selecting the second tab must navigate to the Pages Blanches home page, which is checked
        ' right away.
        F.TabControl1.SelectedIndex = 1
        Egal("/pagesblanches", F.Browser.Url.AbsolutePath, "accueil Pages Blanches")
        F.txtcp.Text = "33000"
        F.NameTextBox.Text = "Dupont"
        Cliquer(F.btnrech2)
        AttendreTable("capture Pages Blances terminée (VERSION D'ESSAI")
        Dim personnes = Capture().Skip(1).ToList()
        Egal(2, personnes.Count, "les deux Dupont de 33000")
        Verifier(personnes.All(Function(l) l.StartsWith("Dupont") AndAlso l.Contains(vbTab & "33000" & vbTab)), "nom et code postal")
        ' No captured line may contain an @ sign, so no e-mail address is written in clear in this
        ' mode.
        Verifier(Not personnes.Any(Function(l) l.Contains("@")), "pas d'e-mail en clair en version d'essai")
        FermerTable()

        ' telsmails absente : la recherche d'e-mail échoue sans bloquer la capture.
        SansTable("telsmails", Sub()
                                   F.txtcp.Text = "33000"
                                   F.NameTextBox.Text = "Dupont"
                                   Cliquer(F.btnrech2)
                                   AttendreTable("capture Pages Blances terminée")
                               End Sub)
        ' With telsmails missing, the e-mail lookup fails, yet the capture must still finish and
        ' write both Dupont lines.
        Egal(2, Capture().Length - 1, "les deux Dupont écrits sans e-mail")
        FermerTable()
        ' Clears the fields and returns to the first tab so the next test starts on the keyword
        ' search.
        F.NameTextBox.Text = ""
        F.txtcp.Text = ""
        F.TabControl1.SelectedIndex = 0
    End Sub
End Module
