''' <summary>Les tests dans l'ordre où ils tournent sur la même fenêtre Form1.</summary>
Module ListeTests
    ''' <summary>
    ''' Tests run in this order on a single Form1, and later ones depend on state left by earlier
    ''' ones. For example, Licence deletes the licence file, and Table.Ouverture is the test that
    ''' first opens the table window from Form1. The Runner keeps a test only when one of its
    ''' arguments is a substring of the test's key, so the keys also serve as filters.
    ''' </summary>
    Function Liste() As List(Of KeyValuePair(Of String, Action))
        Dim l As New List(Of KeyValuePair(Of String, Action))
        ' The lambda adds to the list l declared above, so the order of the calls below is the run
        ' order.
        Dim ajouter = Sub(nom As String, a As Action) l.Add(New KeyValuePair(Of String, Action)(nom, a))
        ajouter("demarrage: titre, bulletins, listes, page d'accueil, dossier de données", AddressOf Demarrage.Ouverture)
        ajouter("demarrage: rapport d'erreur écrit dans errors", AddressOf Demarrage.RapportErreur)
        ajouter("regions: une région coche ses départements, tous / aucun", AddressOf Demarrage.Regions)
        ajouter("licence: Activer avec une clé inconnue, Désactiver, Acheter, À propos", AddressOf Demarrage.Licence)
        ajouter("recherche: champs vides refusés (mot-clé, département, code postal, nom ou rue)", AddressOf Capture.ChampsVides)
        ajouter("recherche: mot-clé sans résultat reste sur TROUVER", AddressOf Capture.SansResultat)
        ajouter("pages jaunes: TROUVER, LANCER, 3 pages, fichiers, data2, fin et table", AddressOf Capture.MotCle)
        ajouter("pages jaunes: deux départements à la suite, fin sans limite d'essai", AddressOf Capture.DeuxDepartements)
        ajouter("pages jaunes: arrêt de capture, RAZ, relance de la pagination", AddressOf Capture.ArretRazRelance)
        ajouter("rubriques: liste, « comme », un département, capture de la rubrique", AddressOf Capture.Rubriques)
        ajouter("pages blanches: code postal et nom, fiches écrites, table", AddressOf Capture.PagesBlanches)
        ajouter("fichier: Dossier Programme, Exporter dernière capture", AddressOf Demarrage.MenuFichier)
        ' This test starts separate child processes, because closing and Quitter end the process.
        ajouter("fermeture: réglages enregistrés puis relus, Quitter", AddressOf Fermeture.Reglages)
        ajouter("table: ouverture sur la dernière capture, masquage d'essai", AddressOf Table.Ouverture)
        ajouter("table: tout cocher / décocher, cocher et décocher par champ", AddressOf Table.Cocher)
        ajouter("table: supprimer cochés / décochés", AddressOf Table.Supprimer)
        ajouter("table: doublons par nom + adresse, tel, fax, mail, site, nuls", AddressOf Table.Doublons)
        ajouter("table: export csv et txt limité à 5 lignes", AddressOf Table.Exporter)
        ajouter("table: importer un fichier ; avec titres", AddressOf Table.Importer)
        ajouter("table: supprimer capture, Google Maps, Stop sondage, fermer", AddressOf Table.Fermer)
        Return l
    End Function
End Module
