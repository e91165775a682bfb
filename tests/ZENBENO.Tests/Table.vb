''' <summary>Fenêtre « table des captures » (bases) sur une capture écrite comme collectedata3.</summary>
Module Table
    ''' <summary>
    ''' There are seven listings with 12 pipe-separated fields in the header order of 318. Rows 0
    ''' and 1 are the same listing under two activities, with the same name, address, phones and
    ''' ident. Row 4 has a four-digit fax, and rows 2, 4 and 6 have no mail.
    ''' </summary>
    Private ReadOnly Lignes As String() = {
        "Plomberie Bordelaise|14 cours de l'Intendance|33000|Bordeaux|0556441201|0556441299|0612457801|plomberie.bordelaise@example.fr|https://www.pagesjaunes.fr/pros/33100101|Plombiers||33100101",
        "Plomberie Bordelaise|14 cours de l'Intendance|33000|Bordeaux|0556441201|0556441299|0612457801|plomberie.bordelaise@example.fr|https://www.pagesjaunes.fr/pros/33100101|Chauffagistes||33100101",
        "Électricité Gérard|3 rue Sainte-Catherine|33000|Bordeaux|0456001122|||||Électriciens||33100201",
        "Boulangerie Dupré|8 rue Oberkampf|75011|Paris|0143550011|0143550012||contact@dupre.example.fr|https://www.pagesjaunes.fr/pros/75100301|Boulangeries-pâtisseries|marketing direct|75100301",
        "Café Müller|2 place Bellecour|69002|Lyon|0378000000|0143||||Restaurants||69100201",
        "Pizzeria Roma|5 rue Mercière|69002|Lyon|0478112233|0478112299||roma@pizzeria.example.fr|https://www.pagesjaunes.fr/pros/69100202|Pizzerias||69100202",
        "Serrurerie Paris Est|40 rue de Lyon|75012|Paris|0143550099||0699887766||https://www.pagesjaunes.fr/pros/75100401|Serruriers||75100401"}

    ''' <summary>collecte.txt avec l'en-tête d'insert_titre et une ligne par fiche et activité.</summary>
    Sub EcrireCapture()
        Dim contenu = {"Nom", "adresse", "cp", "ville", "tel", "fax", "mobile", "mail", "siteweb", "activ", "comment", "ident"}
        ' The header and each row end with a tab. Pipes become tabs, giving 12 tab-separated
        ' fields per line.
        Dim texte = {String.Join(vbTab, contenu) & vbTab}.Concat(Lignes.Select(Function(l) l.Replace("|", vbTab) & vbTab))
        File.WriteAllLines(Donnees("collecte.txt"), texte, Text.Encoding.GetEncoding(1252))
        ' The CSV copy is the same text with every tab replaced by a semicolon. sauve.txt is then
        ' overwritten with the tab version.
        File.WriteAllLines(Donnees("collecte.csv"), texte.Select(Function(l) l.Replace(vbTab, ";")), Text.Encoding.GetEncoding(1252))
        File.Copy(Donnees("collecte.txt"), Donnees("sauve.txt"), True)
    End Sub

    Private ReadOnly Property B As bases
        Get
            ' Each access returns the default instance of the bases form, so every test in this
            ' module works on one window.
            Return Global.ZENBENO.My.MyProject.Forms.bases
        End Get
    End Property

    Private Function Cellule(ligne As Integer, colonne As String) As String
        ' Cell values are turned into text with ToString, so an empty Nothing cell would throw
        ' here.
        Return B.ContactGrid.Rows(ligne).Cells(colonne).Value.ToString()
    End Function

    Private Function Noms() As String
        ' Only the first word of each name is kept, so row 0 appears as "Plomberie" in the joined
        ' list.
        Return String.Join(",", B.ContactGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells("Nom").Value.ToString().Split(" "c)(0)))
    End Function

    Private Function Coches() As Integer
        ' Column 0 is the selection checkbox, and a row counts as checked when its value prints as
        ' "True".
        Return B.ContactGrid.Rows.Cast(Of DataGridViewRow)().Count(Function(r) r.Cells(0).Value.ToString() = "True")
    End Function

    ''' <summary>Recharge collecte.txt par le bouton de la fenêtre, sans masquage.</summary>
    Private Sub Recharger()
        ' The capture is rewritten before each reload because deletions from earlier tests change
        ' the grid; every test starts from the same seven rows.
        EcrireCapture()
        Cliquer(B.btn_csv_to_access)
        Egal(7, B.ContactGrid.Rows.Count, "lignes rechargées")
    End Sub

    Sub Ouverture()
        EcrireCapture()
        Dim avant = Dialogues.Vus.Count
        ' The table window is opened from Form1's button; its first load must show the trial
        ' message checked at 362.
        Cliquer(F.btngestion)
        Attendre(Function() B.Visible, 20, "table des captures affichée")
        Egal(7, B.ContactGrid.Rows.Count, "lignes de collecte.txt")
        Egal("selection,Nom,adresse,cp,ville,tel,fax,mobile,mail,siteweb,activ,comment,ident", String.Join(",", B.ContactGrid.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.Name)), "colonnes, sans NoName")
        Verifier(Not B.ContactGrid.Columns("ident").Visible, "ident caché")
        Egal("Électricité Gérard", Cellule(2, "Nom"), "accents lus en ANSI")
        ' In trial mode "0556441201" keeps its first four digits and shows the other six as #. The
        ' four-digit fax of row 4 is kept as is.
        Egal("0556######", Cellule(0, "tel"), "téléphone masqué en essai")
        Egal("0143", Cellule(4, "fax"), "fax court non masqué")
        ' The mail "plomberie.bordelaise@…" keeps three letters followed by five dots.
        Egal("plo.....", Cellule(0, "mail"), "mail masqué")
        Verifier(Dialogues.Vus.Skip(avant).Any(Function(v) v.Contains("nombre de capture limitées")), "message d'essai")
    End Sub

    Sub Cocher()
        Recharger()
        Cliquer(B.btn_tout)
        Egal(7, Coches(), "tout cocher")
        Cliquer(B.btn_rien)
        Egal(0, Coches(), "tout décocher")
        B.cmbchamps.SelectedIndex = B.cmbchamps.Items.IndexOf("ville")
        B.cmbchoice.Text = "commencant par"
        B.Txtcontenu.Text = "Bor"
        Cliquer(B.btn_cocher)
        ' Rows 0, 1 and 2 are the only ones whose town begins with "Bor", which gives 3.
        Egal(3, Coches(), "ville commençant par Bor")
        B.cmbchamps.SelectedIndex = B.cmbchamps.Items.IndexOf("adresse")
        B.cmbchoice.Text = "contenant"
        B.Txtcontenu.Text = "Lyon"
        Cliquer(B.btn_cocher)
        ' Checking by field adds to the checks already set: only row 6 has "Lyon" in its address,
        ' so 3 + 1 = 4.
        Egal(4, Coches(), "adresse contenant Lyon")
        B.Txtcontenu.Text = "Intendance"
        Cliquer(B.btn_decocher)
        ' Rows 0 and 1 contain "Intendance" and are unchecked, leaving rows 2 and 6.
        Egal(2, Coches(), "décocher adresse contenant Intendance")
        B.cmbchamps.SelectedIndex = B.cmbchamps.Items.IndexOf("Nom")
        B.cmbchoice.Text = "commencant par"
        B.Txtcontenu.Text = "Gérard"
        Cliquer(B.btn_decocher)
        ' "Gérard" is the second word of row 2's name, so "commencant par" matches nothing and the
        ' count stays at 2.
        Egal(2, Coches(), "Gérard n'est pas en tête du nom")
    End Sub

    Sub Supprimer()
        Recharger()
        B.ContactGrid.ClearSelection()
        B.ContactGrid.Rows(3).Cells(0).Value = True
        B.ContactGrid.Rows(6).Cells(0).Value = True
        Cliquer(B.btn_supprcoches)
        ' Rows 3 and 6 are removed, leaving the five names in their original order.
        Egal("Plomberie,Plomberie,Électricité,Café,Pizzeria", Noms(), "cochés supprimés")
        B.ContactGrid.ClearSelection()
        ' After that deletion, row 2 is the electrician, which is the only row kept when unchecked
        ' rows are removed.
        B.ContactGrid.Rows(2).Cells(0).Value = True
        Cliquer(B.btn_supprdecoches)
        Egal("Électricité", Noms(), "décochés supprimés")
    End Sub

    Sub Doublons()
        ' Each case sets the option, the flag that also removes empty values, and the first words
        ' expected to remain. Name + address, tel, or fax alone drop only row 1, the duplicate of
        ' row 0. Mail with empty values also drops rows 2, 4 and 6, which have no mail. Site with
        ' empty values drops rows 2 and 4 but keeps row 6, which has a site.
        Dim cas = {
            New With {.Option = B.Radionomadr2, .Nuls = False, .Reste = "Plomberie,Électricité,Boulangerie,Café,Pizzeria,Serrurerie"},
            New With {.Option = B.Radiotel2, .Nuls = False, .Reste = "Plomberie,Électricité,Boulangerie,Café,Pizzeria,Serrurerie"},
            New With {.Option = B.Radiofax2, .Nuls = False, .Reste = "Plomberie,Électricité,Boulangerie,Café,Pizzeria,Serrurerie"},
            New With {.Option = B.Radiofax2, .Nuls = True, .Reste = "Plomberie,Boulangerie,Pizzeria"},
            New With {.Option = B.Radiomail2, .Nuls = True, .Reste = "Plomberie,Boulangerie,Pizzeria"},
            New With {.Option = B.Radiosite, .Nuls = True, .Reste = "Plomberie,Boulangerie,Pizzeria,Serrurerie"}}
        For Each c In cas
            ' Duplicate removal deletes rows, so the grid is reloaded for every case.
            Recharger()
            B.ContactGrid.ClearSelection()
            c.Option.Checked = True
            B.chknuls2.Checked = c.Nuls
            Cliquer(B.Btndoubl2)
            Egal(c.Reste, Noms(), "doublons " & c.Option.Text & If(c.Nuls, " + nuls", ""))
            ' The wait cursor must be off again once the search ends.
            Verifier(Not Application.UseWaitCursor, "fini() après la recherche de doublons")
        Next
    End Sub

    Sub Exporter()
        Recharger()
        Cliquer(B.btn_tout)
        Dim csv = Path.Combine(Path.GetTempPath(), "export_" & Guid.NewGuid().ToString("N") & ".csv")
        ' The queued path is typed into the save dialog by Dialogues, and the extension of that
        ' path selects the output format.
        Dialogues.Reponses.Enqueue(csv)
        Cliquer(B.btn_export2)
        Dim lignes = Lire(csv)
        Egal("Nom;adresse;cp;ville;tel;fax;mobile;mail;siteweb;activ;comment;ident;", lignes(0), "en-tête csv")
        ' In trial mode the export writes at most 5 rows, so with the header the file has 6 lines.
        Egal(6, lignes.Length, "en-tête et 5 lignes en essai")
        ' lignes(3) is the third data row, grid row 2. The export writes the full phone number,
        ' not the grid's masked text.
        Egal("Électricité Gérard;3 rue Sainte-Catherine;33000;Bordeaux;0456001122;;;;;Électriciens;;33100201;", lignes(3), "ligne csv")
        Verifier(Dialogues.Vu("export limité à 5 lignes"), "message de limite d'essai")
        Dim txt = Path.ChangeExtension(csv, ".txt")
        Dialogues.Reponses.Enqueue(txt)
        Cliquer(B.btn_export2)
        ' The first 11 characters are "Nom", a tab and "adresse" (3 + 1 + 7).
        Egal("Nom" & vbTab & "adresse", Lire(txt)(0).Substring(0, 11), "en-tête tabulé")
        Egal(6, Lire(txt).Length, "txt limité aussi")
    End Sub

    Sub Importer()
        ' A fresh folder ensures that the Schema.ini checked at 452 was written by this import.
        Dim dossier = Path.Combine(Path.GetTempPath(), "import_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dossier)
        Dim fichier = Path.Combine(dossier, "clients.csv")
        File.WriteAllLines(fichier, {"Nom;ville;cp", "Hôtel Béranger;Nîmes;30000", "Crêperie Ty Breizh;Quimper;29000"}, Text.Encoding.GetEncoding(1252))
        Dialogues.Reponses.Enqueue(fichier)
        ' The queue is read in order: first the path for the open dialog, then "Yes", which
        ' matches the Yes button by its DialogResult name in the message box.
        Dialogues.Reponses.Enqueue("Yes")
        Cliquer(B.btnimport2)
        Egal("selection,Nom,ville,cp", String.Join(",", B.ContactGrid.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.Name)), "colonnes importées")
        Egal("Hôtel Béranger|Nîmes", Cellule(0, "Nom") & "|" & Cellule(0, "ville"), "première fiche")
        ' The two data lines become rows, which shows the first line was taken as column titles.
        Egal(2, B.ContactGrid.Rows.Count, "fiches importées")
        Verifier(File.ReadAllText(Path.Combine(dossier, "Schema.ini")).Contains("[clients.csv]"), "Schema.ini écrit à côté")
        Verifier(Dialogues.Vu("Sélection importée de " & fichier), "message d'import")
        B.Radiotel2.Checked = True
        Cliquer(B.Btndoubl2)
        ' The imported table has no tel column, yet the wait cursor must still be cleared.
        Verifier(Not Application.UseWaitCursor, "fini() quand la table importée n'a pas de colonne tel")
    End Sub

    Sub Fermer()
        Recharger()
        ' The current cell is on row 3, so the map is built from that row's address and town.
        B.ContactGrid.CurrentCell = B.ContactGrid.Rows(3).Cells(1)
        B.GoogleMapsToolStripMenuItem1.PerformClick()
        Dim carte = Global.ZENBENO.My.MyProject.Forms.gps
        Attendre(Function() carte.WBG.Url IsNot Nothing AndAlso Not carte.WBG.IsBusy AndAlso carte.WBG.Document IsNot Nothing, 20, "carte chargée")
        Egal("https://maps.google.com/maps?q=8+rue+Oberkampf+Paris+France", carte.WBG.Url.ToString(), "adresse de la fiche")
        Verifier(carte.WBG.Document.Body.InnerText.Contains("8 rue Oberkampf Paris France"), "page de carte : " & carte.WBG.Document.Body.InnerText)
        carte.Close()

        B.btnarreter.Enabled = True
        Cliquer(B.btnarreter)
        ' arret is a private field of the form, read through reflection by Champ.
        Verifier(CBool(Champ(B, "arret")), "Stop sondage lève l'arrêt")

        ' This "Yes" answers the confirmation box; afterwards only the header line remains in
        ' collecte.txt.
        Dialogues.Reponses.Enqueue("Yes")
        Cliquer(B.boutsuppr)
        Egal(0, B.ContactGrid.Rows.Count, "capture supprimée")
        Egal(1, Lire(Donnees("collecte.txt")).Length, "en-tête seul")

        Recharger()
        ' The capture is reloaded so that the files exist again; answering Yes on close must
        ' delete all three in trial mode.
        Dialogues.Reponses.Enqueue("Yes")
        B.Close()
        Verifier(Not File.Exists(Donnees("collecte.txt")) AndAlso Not File.Exists(Donnees("collecte.csv")) AndAlso Not File.Exists(Donnees("sauve.txt")), "fichiers de capture effacés en essai")
    End Sub
End Module
