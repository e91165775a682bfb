''' <summary>Démarrage, régions, licence et menu Fichier de Form1.</summary>
Module Demarrage
    Sub Ouverture()
        ' The title is expected to end with the server's current date in year-month-day form, so
        ' it is read from the database rather than the local clock.
        Dim dateServeur = CStr(Sql("SELECT DATE_FORMAT(CURDATE(), '%Y-%m-%d')"))
        Egal("ZENBENO 9.1.0.0 Licence non activée " & dateServeur, F.Text, "titre")
        ' The licence flag must be off because no licence file exists yet; the Licence test only
        ' deletes that file again after writing it.
        Verifier(Not AppState.licence, "pas de licence sans fichier licence")
        Verifier(F.lblticket.Text.StartsWith("Etat du service: ") AndAlso F.lblticket.Text.EndsWith("Version 9.1.0 disponible"), "bulletin V9 : " & F.lblticket.Text)
        Verifier(F.lbl_avert.Text.Contains("Service opérationnel"), "bulletin ZENBENO : " & F.lbl_avert.Text)
        Egal("9.1.0", AppPaths.versite, "version lue par verver")
        ' 24 regions and 121 departments; with indices 0 to 120, the Paris district codes begin at
        ' index 74 and 98000 is the last item at index 120.
        Egal(24, F.lvreg.Items.Count, "régions")
        Egal(121, F.lvdept.Items.Count, "départements")
        Egal("75001", F.lvdept.Items(74).Text, "arrondissements après 74")
        Egal("98000", F.lvdept.Items(120).Text, "Monaco en dernier")
        Egal("www.pagesjaunes.fr", F.Browser.Url.Host, "page d'accueil")
        Verifier(F.Browser.Document.GetElementById("quoiqui") IsNot Nothing, "formulaire de recherche chargé")
        ' Donnees points into Zenbeno_data under the user's Personal folder, so each file must
        ' have been copied there during startup.
        For Each fichier In {"Schema.ini", "pj.accdb", "campagnes_zenbeno.accdb"}
            Verifier(File.Exists(Donnees(fichier)), fichier & " copié par verifdata")
        Next
        ' Egal uses Object.Equals, so both sides are Long; an Integer 0 would not equal the Long 0
        ' from CLng. Debut is set by Ouvrir just before Form1 opens, so only errors from this run
        ' are counted.
        Egal(0L, CLng(Sql("SELECT COUNT(*) FROM errors WHERE jour >= '" & Debut & "'")), "aucune erreur au démarrage")
    End Sub

    Sub RapportErreur()
        ' Rows are deleted before and after, so on a rerun the SELECT still reads the single row
        ' written here; ExecuteScalar returns the first column of the first row.
        Sql("DELETE FROM errors WHERE proc = 'test_rapport'")
        AppPaths.error_rapport("test_rapport", "91 : essai")
        Egal("Version 9.1.0.0", Sql("SELECT verlog FROM errors WHERE proc = 'test_rapport' AND message = '91 : essai'"), "ligne errors")
        Sql("DELETE FROM errors WHERE proc = 'test_rapport'")
    End Sub

    Sub Regions()
        ' Checking a region checks its departments in lvdept; this first region is expected to
        ' give exactly 67 and 68.
        F.lvreg.Items(0).Checked = True ' Alsace 67 68
        Egal("67,68", String.Join(",", F.lvdept.CheckedItems.Cast(Of ListViewItem)().Select(Function(i) i.Text)), "départements d'Alsace")
        F.lvreg.Items(0).Checked = False
        Egal(0, F.lvdept.CheckedItems.Count, "région décochée")
        ' Cliquer raises OnClick through reflection, so the Click handlers run even if the button
        ' is hidden.
        Cliquer(F.btn_reg)
        Egal(24, F.lvreg.CheckedItems.Count, "tous : régions")
        ' Item "20" is the only department that is not required to be checked.
        Verifier(F.lvdept.Items.Cast(Of ListViewItem)().Where(Function(i) i.Text <> "20").All(Function(i) i.Checked), "tous : chaque département coché")
        Cliquer(F.btreg_aucun)
        Egal(0, F.lvdept.CheckedItems.Count, "aucun")
    End Sub

    Sub Licence()
        Dim licence = Donnees("licence_zenbeno.txt")
        ' The dialog count is noted first, so Skip(refus) sees only the boxes raised by this
        ' click.
        Dim refus = Dialogues.Vus.Count
        ' Dialogues types this queued key into the first TextBox of the next non-message box and
        ' presses its OK button.
        Dialogues.Reponses.Enqueue("CLE-INCONNUE-0123456789-ABCDEFGHIJ")
        F.ActiverToolStripMenuItem.PerformClick()
        Egal("CLE-INCONNUE-0123456789-ABCDEFGHIJ", File.ReadAllLines(licence)(0), "clé écrite")
        Verifier(Dialogues.Vus.Skip(refus).Any(Function(v) v.Contains("Clé incorrecte")), "clé refusée par controle")
        ' Attendre pumps messages for up to 10 seconds until the page log named by ZENBENO_PAGES
        ' lists the purchase page.
        Attendre(Function() PagesOuvertes().Contains("https://www.zenbeno.example/buy.php"), 10, "page d'achat ouverte")
        Verifier(Not AppState.licence AndAlso Not F.Text.Contains("Licence activée"), "toujours sans licence")

        refus = Dialogues.Vus.Count
        F.DésactiverToolStripMenuItem.PerformClick()
        Verifier(Dialogues.Vus.Skip(refus).Any(Function(v) v.Contains("Clé incorrecte")), "Désactiver relance controle")
        ' In the LIKE pattern, the % between D and sactiver matches the accented letter whatever
        ' its stored form.
        Egal(0L, CLng(Sql("SELECT COUNT(*) FROM errors WHERE proc LIKE 'D%sactiver%'")), "Désactiver sans erreur")
        ' The licence file is removed so that later tests run without a licence.
        File.Delete(licence)

        F.AcheterToolStripMenuItem.PerformClick()
        Attendre(Function() PagesOuvertes().Contains("achetez-nos-logiciels.php"), 10, "page Acheter")

        F.AboutZenbenoToolStripMenuItem.PerformClick()
        Dim apropos = Global.ZENBENO.My.MyProject.Forms.AboutBox
        Verifier(apropos.Visible AndAlso apropos.LabelVersion.Text = "Version 9.1.0.0", "À propos : " & apropos.LabelVersion.Text)
        ' The About box is closed so that no open window is left for the next test.
        apropos.OKButton.PerformClick()
    End Sub

    Sub MenuFichier()
        F.DossierProgrammeToolStripMenuItem.PerformClick()
        Attendre(Function() PagesOuvertes().Contains("explorer " & Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Zenbeno_data")), 10, "Explorer sur Zenbeno_data")

        ' The tab-separated lines, each ending with a tab, are written in code page 1252; on
        ' export each tab becomes a semicolon, so "Nom<tab>ville<tab>" comes out as "Nom;ville;".
        File.WriteAllLines(Donnees("sauve.txt"), {"Nom" & vbTab & "ville" & vbTab, "Boulangerie Dupré" & vbTab & "Paris" & vbTab}, Text.Encoding.GetEncoding(1252))
        ' A GUID-based temp name keeps reruns from reading an older export.
        Dim sortie = Path.Combine(Path.GetTempPath(), "export_" & Guid.NewGuid().ToString("N") & ".csv")
        Dialogues.Reponses.Enqueue(sortie)
        F.ExporterDernièreCaptureVersToolStripMenuItem.PerformClick()
        ' Lire decodes in code page 1252, so accented names compare equal to what was written at
        ' 71.
        Egal("Nom;ville;|Boulangerie Dupré;Paris;", String.Join("|", Lire(sortie)), "sauve.txt exporté en ;")
    End Sub
End Module
