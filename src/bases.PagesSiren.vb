Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public Class bases
    Inherits Form

    '' PAGES SIREN

    Private Sub depuis_ident()
        ' Clears the cookies through AppState before any detail page is loaded, so each run starts
        ' without cookies left from an earlier session.
        AppState.DeleteCookies()

        ' When the reverse process is active it is closed here and restarted by relance_inverse at
        ' the end of the method, so the two calls bracket the whole run.
        If proc_inverse Then
            close_inverse()
        End If

        Application.DoEvents()

        ' Counts only the rows that produce a full financial record; the final message reports
        ' this number.
        Dim nb As Integer = 0
        Dim ident As String = ""
        Dim siren As String = ""

        Dim resultat As String
        Dim creation As String
        Dim capital As String
        Dim dirigeants As String
        Dim ca As String
        Dim ebe As String
        Dim effectifs As String
        Dim forme As String = ""
        Dim siret As String = ""
        Dim ape As String = ""
        Dim fburl As String = ""
        Dim FBsite As String = ""
        Dim siege As Boolean
        Dim tel As String = ""
        Dim col_tel As Integer
        Dim col_ident As Integer
        Dim col_forme As Integer ' forme jurique si pas ouverte
        Dim col_dirigeant As Integer ' nom prénom intitulé fontion (Directeur civil), si pas ouverte
        Dim col_site As Integer ' url
        Dim col_capital As Integer
        Dim col_ca As Integer
        Dim col_siege As Integer
        Dim col_ebe As Integer
        Dim col_naf As Integer ' code naf
        Dim col_siren As Integer ' numéro 9 chiffres avec espaces
        Dim col_resultat As Integer
        Dim col_creation As Integer
        Dim col_ets As Integer
        Dim col_effectifs As Integer
        Dim col_fbsite As Integer

        ' Each cell index is found by column name, so the method works whatever the column order.
        ' A name that is not among the grid's columns leaves its index at 0. The enrichment
        ' columns are the ones addcols2 adds.
        For co As Integer = 0 To ContactGrid.Columns.Count - 1
            Select Case ContactGrid.Columns(co).Name.ToString
                Case "tel"
                    col_tel = co
                Case "ident"
                    col_ident = co
                Case "siteweb"
                    col_site = co
                Case "forme"
                    col_forme = co
                Case "dirigeant"
                    col_dirigeant = co
                Case "naf"
                    col_naf = co
                Case "siren"
                    col_siren = co
                Case "resultats"
                    col_resultat = co
                Case "ets"
                    col_ets = co
                Case "creation"
                    col_creation = co
                Case "effectifs"
                    col_effectifs = co
                Case "capital"
                    col_capital = co
                Case "ca"
                    col_ca = co
                Case "siege"
                    col_siege = co
                Case "ebe"
                    col_ebe = co
                Case "fb"
                    col_fbsite = co
            End Select
        Next

        ' debut is shared with crawl and getpage, which measure their own time limits from it.
        ' Here it times the wait for the database connection.
        debut = Now
        ConnectDatabase()

        ' Polls the connection state while DoEvents keeps the form responsive. For example, if the
        ' state is still not Open when more than 10 seconds have passed, the user is warned, the
        ' cursor is reset and the method returns before touching any row.
        While conn.State <> ConnectionState.Open
            If DateDiff(DateInterval.Second, debut, Now) > 10 Then
                MsgBox("vérifiez votre connexion")
                Cursor = Cursors.Default
                Exit Sub
            End If
            Application.DoEvents()
        End While

        Cursor = Cursors.Default

        arret = False

        ' repere holds the 1-based counter text set by DGV_SelectionChanged, so the run resumes at
        ' the selected row. For example, with the third row selected repere is "3" and the loop
        ' starts at index 2.
        For i As Integer = repere - 1 To ContactGrid.Rows.Count - 1

            ContactGrid.Rows(i).Cells(0).Selected = True

            ' Keeps the current row nine rows below the top of the view once i reaches 11. For
            ' example, at i = 15 the first displayed row is index 6.
            If i - 10 > 0 Then
                ContactGrid.FirstDisplayedScrollingRowIndex = ContactGrid.Rows(i - 9).Index
            End If

            ' Shows the same 1-based "i / n" format as the selection handler.
            lblcompteur.Text = CStr(i + 1) & " / " & CStr(ContactGrid.Rows.Count)

            ContactGrid.Refresh()
            ' Lets the grid repaint and lets a click on the stop button be processed before the
            ' arret check below.
            Application.DoEvents()

            If i > 3 Then
                Label8.Text = "Patientez svp..."
            End If

            ' arret is set by btnarret_Click. It is checked once per row, before that row's page
            ' is fetched, so the current row always finishes.
            If arret Then
                Exit For
            End If

            ' Both values are read before the Try, and tel is later used as the key in every
            ' generated statement.
            tel = ContactGrid.Rows(i).Cells(col_tel).Value.ToString
            ident = ContactGrid.Rows(i).Cells(col_ident).Value.ToString

            If loquace Then
                Console.WriteLine("tel: " & tel & "  ident: " & ident & vbCrLf)
            End If

            Dim site As String

            Try
                Application.DoEvents()

                ' Every field is reset for each row, so a value found on one page is never written
                ' into the next row's statements.
                resultat = ""
                capital = ""
                creation = ""
                siret = ""
                site = ""
                ape = ""
                ca = ""
                ebe = ""
                forme = ""
                dirigeants = ""
                FBsite = ""
                effectifs = ""
                fburl = ""
                siege = False

                ' A row with an empty ident is not fetched and produces no statement, but the
                ' Finally step still runs.
                If ident.Length > 0 Then

                    Dim adr As String = "https://www.pagesjaunes.fr/pros/detail?bloc_id=" & ident

                    ' The detail page is addressed only by the row's ident. The fixed five-second
                    ' Delay gives the control time to load before DocumentText is read.
                    WB111.Navigate(adr)

                    Application.DoEvents()
                    Delay(5, "collecte_inverse_det 317")

                    Dim codehtml As String = WB111.DocumentText

                    Dim capt_fb As String = ""
                    Dim site0 As String = ""

                    ' RightToLeft returns the last match in the page. It only serves to test
                    ' whether any URL is present before all matches are scanned below.
                    capt_fb = Regex.Match(codehtml, msk_url, RegexOptions.RightToLeft).ToString

                    If capt_fb.Length > 0 Then

                        ' Matches are scanned in page order, so a later match replaces an earlier
                        ' one. FBsite ends with the last social-network link, and site0 with the
                        ' last link outside the directory's own domain.
                        For Each match As Match In Regex.Matches(codehtml, msk_url)

                            ' InStr returns a position, and Or combines the three positions
                            ' bitwise, so the test is true when any of the three words occurs.
                            If InStr(match.Value, "twitter") Or InStr(match.Value, "facebook") Or InStr(match.Value, "instagram") Then
                                FBsite = match.Value
                            ElseIf InStr(match.Value, "pagesjaunes.fr") = 0 Then
                                site0 = match.Value
                            End If
                        Next

                        ' Strips the title attribute prefix and the " nouvelle fenêtre" text that
                        ' the URL mask can capture along with the address.
                        site0 = Replace(site0, "title=" & Chr(34), "")
                        site0 = Replace(site0, " nouvelle fenêtre", "")


                        ' For strings, = Nothing is also true for "", so FBsite always ends up as
                        ' a string for the replacements below.
                        If FBsite = Nothing Then
                            FBsite = ""
                        End If

                        FBsite = Replace(FBsite, "title=" & Chr(34), "")
                        FBsite = Replace(FBsite, " nouvelle fenêtre", "")

                        ' When any URL was found, both cells are overwritten, even with an empty
                        ' string.
                        ContactGrid.Rows(i).Cells(col_site).Value = site0
                        ContactGrid.Rows(i).Cells(col_fbsite).Value = FBsite

                        If loquace Then
                            Console.WriteLine("site: " & site0 & " fb :" & FBsite & vbCrLf)
                        End If

                    End If

                    ' Each field below follows the same pattern: take the last match of its mask,
                    ' strip the surrounding markup, and write the cell only when something
                    ' matched. Otherwise the cell keeps its previous value.
                    siret = Regex.Match(codehtml, msk_siret, RegexOptions.RightToLeft).ToString
                    If siret.Length > 0 Then
                        siret = Replace(siret, "valeur" & Chr(34) & ">", "")
                        ContactGrid.Rows(i).Cells(col_siren).Value = siret
                        If loquace Then
                            Console.WriteLine("siret: " & siret & vbCrLf)
                        End If
                    End If

                    ape = Regex.Match(codehtml, msk_ape, RegexOptions.RightToLeft).ToString
                    If ape.Length > 0 Then
                        ape = Replace(ape, "valeur" & Chr(34) & ">", "")
                        ContactGrid.Rows(i).Cells(col_naf).Value = ape
                        If loquace Then
                            Console.WriteLine(ape & vbCrLf)
                        End If
                    End If

                    effectifs = Regex.Match(codehtml, msk_salaries, RegexOptions.RightToLeft).ToString
                    If effectifs.Length > 0 Then
                        effectifs = Replace(effectifs, "valeur" & Chr(34) & ">", "")
                        ContactGrid.Rows(i).Cells(col_effectifs).Value = effectifs
                        If loquace Then
                            Console.WriteLine(effectifs & vbCrLf)
                        End If
                    End If

                    ' The labelled strong tag is removed as a whole before single ">" characters
                    ' are removed, because removing ">" first would split it into fragments that
                    ' the later replacements do not catch. The entities are decoded last.
                    forme = Regex.Match(codehtml, msk_forme, RegexOptions.RightToLeft).ToString
                    If forme.Length > 0 Then
                        forme = Replace(forme, "<strong>Forme juridique</strong>", "")
                        forme = Replace(forme, "<span class=", "")
                        forme = Replace(forme, "</span>", "")
                        forme = Replace(forme, ">", "")
                        forme = Replace(forme, "valeur", "")
                        forme = Replace(forme, Chr(34), "")
                        forme = Replace(forme, "  ", "")
                        forme = Replace(forme, vbCrLf, "")
                        forme = Trim(forme)
                        forme = Replace(forme, "&agrave;", "à")
                        forme = Replace(forme, "&#039;", "'")
                        ' A page that holds a SIRET number but whose legal-form value cleans down
                        ' to nothing is recorded as "Affaire personnelle".
                        If forme = "" And siret.Length > 0 Then
                            forme = "Affaire personnelle"
                        End If

                        ContactGrid.Rows(i).Cells(col_forme).Value = forme
                        If loquace Then
                            Console.WriteLine(forme & vbCrLf)
                        End If
                    End If

                    creation = Regex.Match(codehtml, msk_creation, RegexOptions.RightToLeft).ToString
                    If creation.Length > 0 Then
                        creation = Replace(creation, "date_creation_entreprise=", "")
                        ContactGrid.Rows(i).Cells(col_creation).Value = creation
                        If loquace Then
                            Console.WriteLine(creation & vbCrLf)
                        End If
                    End If

                    ' Capital, turnover, EBE and net result are cleaned with the same sequence of
                    ' replacements, differing only in the label text removed first.
                    capital = Regex.Match(codehtml, msk_capital, RegexOptions.RightToLeft).ToString
                    If capital.Length > 0 Then
                        capital = Replace(capital, "<strong>Capital social</strong>", "")
                        capital = Replace(capital, "<span class=", "")
                        capital = Replace(capital, "</span>", "")
                        capital = Replace(capital, ">", "")
                        capital = Replace(capital, "valeur", "")
                        capital = Replace(capital, Chr(34), "")
                        capital = Replace(capital, "  ", "")
                        capital = Replace(capital, vbCrLf, "")
                        capital = Trim(capital)
                        ContactGrid.Rows(i).Cells(col_capital).Value = capital
                        If loquace Then
                            Console.WriteLine(capital & vbCrLf)
                        End If
                    End If

                    ' The pattern ends with the literal value "Siège", so any match contains
                    ' "iège" and sets siege to True. Without a match, the cell is left untouched
                    ' and siege stays False in the statements.
                    Dim def_siege As String = "(<strong>Typologie de l&#039;établissement<\/strong>)(\s+)(<\/span>)(\s+)(<span class=" & Chr(34) & "valeur" & Chr(34) & ">)(Siège)(<\/span>)"
                    Dim siege0 As String = Regex.Match(codehtml, def_siege, RegexOptions.RightToLeft).ToString
                    If siege0.Length > 0 Then
                        If InStr(siege0, "iège") Then
                            siege = True
                        Else
                            siege = False
                        End If
                        ContactGrid.Rows(i).Cells(col_siege).Value = siege
                    End If

                    ' Leader entries come as list items. If the cleaned text starts with "<li>",
                    ' the item tags are simply removed, so entries are joined with no separator.
                    ' Otherwise the text is split on "</li>" and the piece after the last closing
                    ' tag is dropped. For example, " <li>A</li> <li>B</li></ul>" splits into "
                    ' <li>A", " <li>B" and "</ul>", and only the first two are kept, joined with
                    ' spaces.
                    dirigeants = Regex.Match(codehtml, msk_dirigeants, RegexOptions.RightToLeft).ToString
                    If dirigeants.Length > 0 Then
                        dirigeants = Replace(dirigeants, "<strong>Principaux dirigeants</strong>", "")
                        dirigeants = Replace(dirigeants, "</span>", "")
                        dirigeants = Replace(dirigeants, "<span class=" & Chr(34) & "valeur" & Chr(34) & ">", "")
                        dirigeants = Replace(dirigeants, "<ul class=" & Chr(34) & "list-u" & Chr(34) & ">", "")
                        dirigeants = Replace(dirigeants, "</span>", "")
                        If InStr(dirigeants, "<li>") = 1 Then
                            dirigeants = Replace(dirigeants, "<li>", "")
                            dirigeants = Replace(dirigeants, "</li>", "")
                        Else
                            Dim tabdir() As String = Split(dirigeants, "</li>")
                            dirigeants = ""
                            For i1 As Integer = 0 To UBound(tabdir) - 1
                                dirigeants &= " " & tabdir(i1)
                            Next
                            dirigeants = Trim(Replace(dirigeants, "</li>", ""))
                            dirigeants = Trim(Replace(dirigeants, "<li>", ""))

                        End If
                        dirigeants = Replace(dirigeants, "</ul>", "")
                        ' Each pair of spaces is deleted rather than reduced to one, which also
                        ' removes indentation left from the HTML.
                        dirigeants = Replace(dirigeants, "  ", "")
                        dirigeants = Replace(dirigeants, vbCrLf, "")
                        dirigeants = Replace(dirigeants, "&agrave;", "à")
                        dirigeants = Replace(dirigeants, "&#039;", "'")

                        ContactGrid.Rows(i).Cells(col_dirigeant).Value = dirigeants
                        If loquace Then
                            Console.WriteLine(dirigeants & vbCrLf)
                        End If
                    End If

                    ca = Regex.Match(codehtml, msk_caht, RegexOptions.RightToLeft).ToString
                    If ca.Length > 0 Then
                        ca = Replace(ca, "<strong>Chiffre d&#039;affaires (CA)</strong>", "")
                        ca = Replace(ca, "<span class=", "")
                        ca = Replace(ca, "</span>", "")
                        ca = Replace(ca, ">", "")
                        ca = Replace(ca, "valeur", "")
                        ca = Replace(ca, Chr(34), "")
                        ca = Replace(ca, "  ", "")
                        ca = Replace(ca, vbCrLf, "")
                        ca = Trim(ca)
                        ContactGrid.Rows(i).Cells(col_ca).Value = ca
                        If loquace Then
                            Console.WriteLine("caht: " & ca & vbCrLf)
                        End If
                    End If

                    ebe = Regex.Match(codehtml, msk_ebe, RegexOptions.RightToLeft).ToString
                    If ebe.Length > 0 Then
                        ebe = Replace(ebe, "<strong>Excédent brut d&#039;exploitation (EBE)</strong>", "")
                        ebe = Replace(ebe, "<span class=", "")
                        ebe = Replace(ebe, "</span>", "")
                        ebe = Replace(ebe, ">", "")
                        ebe = Replace(ebe, "valeur", "")
                        ebe = Replace(ebe, Chr(34), "")
                        ebe = Replace(ebe, "  ", "")
                        ebe = Replace(ebe, vbCrLf, "")
                        ebe = Trim(ebe)
                        ContactGrid.Rows(i).Cells(col_ebe).Value = ebe
                        If loquace Then
                            Console.WriteLine("ebe: " & ebe & vbCrLf)
                        End If
                    End If

                    resultat = Regex.Match(codehtml, msk_resultat, RegexOptions.RightToLeft).ToString
                    If resultat.Length > 0 Then
                        resultat = Replace(resultat, "<strong>Résultat net</strong>", "")
                        resultat = Replace(resultat, "<span class=", "")
                        resultat = Replace(resultat, "</span>", "")
                        resultat = Replace(resultat, ">", "")
                        resultat = Replace(resultat, "valeur", "")
                        resultat = Replace(resultat, Chr(34), "")
                        resultat = Replace(resultat, "  ", "")
                        resultat = Replace(resultat, vbCrLf, "")
                        resultat = Trim(resultat)
                        ContactGrid.Rows(i).Cells(col_resultat).Value = resultat
                        If loquace Then
                            Console.WriteLine("résultat: " & resultat & vbCrLf)
                        End If
                    End If

                    ' A SIRET longer than 10 characters selects the full record: one statement for
                    ' the financial table and one for the coordinates table. Only this branch
                    ' increments nb.
                    If siret.Length > 10 Then

                        nb += 1
                        ' The upsert uses the MySQL ON DUPLICATE KEY UPDATE form. Every text value
                        ' passes through addslashes, and siege is written as 0 or 1 through
                        ' Convert.ToInt32.
                        Dim sql0 As String = "INSERT INTO `siren`(`tel`, `siren`, `naf`, `immat`, `forme`, `capital`, `dirigeant`, `ca`, `ebe`, `resultat`, `effectifs`, `siege`) VALUES ('" & addslashes(tel) & "', '" & addslashes(siret) & "', '" & addslashes(ape) & "', '" & addslashes(creation) & "', '" & addslashes(forme) & "', '" & addslashes(capital) & "', '" & addslashes(dirigeants) & "', '" & addslashes(ca) & "', '" & addslashes(ebe) & "', '" & addslashes(resultat) & "', '" & addslashes(effectifs) & "', '" & Convert.ToInt32(siege) & "') ON DUPLICATE KEY UPDATE  `siren` = '" & addslashes(siret) & "', `naf` = '" & addslashes(ape) & "', `immat` = '" & addslashes(creation) & "', `forme` = '" & addslashes(forme) & "', `capital` = '" & addslashes(capital) & "', `dirigeant` = '" & addslashes(dirigeants) & "', `ca` = '" & addslashes(ca) & "', `ebe` = '" & addslashes(ebe) & "', `resultat` = '" & addslashes(resultat) & "', `effectifs` = '" & addslashes(effectifs) & "', `siege` = '" & Convert.ToInt32(siege) & "';"

                        ' The SIRET is split by position: the first nine characters go to siren
                        ' and the next five to nic. For example, "12345678900017" gives
                        ' "123456789" and "00017". The update date uses yyyy-MM-dd.
                        sql0 &= "INSERT INTO `sirene_coord`(`siren`, `nic`, `tel`, `url`, `fb`, `contact`, `date_maj`) VALUES ('" & addslashes(Mid(siret, 1, 9)) & "', '" & addslashes(Mid(siret, 10, 5)) & "','" & addslashes(tel) & "','" & addslashes(site0) & "','" & addslashes(FBsite) & "','" & addslashes(dirigeants) & "','" & Format(Now, "yyyy-MM-dd") & "') ON DUPLICATE KEY UPDATE tel ='" & addslashes(tel) & "', url = '" & addslashes(site0) & "', fb = '" & addslashes(FBsite) & "', contact = '" & addslashes(dirigeants) & "', date_maj = '" & Format(Now, "yyyy-MM-dd") & "';"

                        If loquace Then
                            Console.WriteLine(sql0)
                        End If

                        ' The statements are appended to ann_data.sql in code page 1252 rather
                        ' than run on the connection. The file grows across runs, and ZipData is
                        ' called after each write.
                        Dim outFile As New StreamWriter(mesdocs + "\ann_data.sql", True, System.Text.Encoding.GetEncoding(1252))
                        outFile.WriteLine(sql0)
                        outFile.Close()
                        ZipData()
                    ElseIf site0.Length > 0 Or Not String.IsNullOrEmpty(FBsite) Or dirigeants.Length > 0 Then 'coordonnées
                        Dim sql As String = "INSERT INTO `sirene_coord`(`tel`, `url`, `fb`, `contact`, `date_maj`) VALUES ('" & addslashes(tel) & "','" & addslashes(site0) & "','" & addslashes(FBsite) & "','" & addslashes(dirigeants) & "','" & Format(Now, "yyyy-MM-dd") & "') ON DUPLICATE KEY UPDATE tel ='" & addslashes(tel) & "', url = '" & addslashes(site0) & "', fb = '" & addslashes(FBsite) & "', contact = '" & addslashes(dirigeants) & "', date_maj = '" & Format(Now, "yyyy-MM-dd") & "';"

                        If loquace Then
                            Console.WriteLine(sql)
                        End If

                        Dim outFile As New StreamWriter(mesdocs + "\ann_data.sql", True, System.Text.Encoding.GetEncoding(1252))
                        outFile.WriteLine(sql)
                        outFile.Close()
                        ZipData()
                    Else
                        ' A row with nothing to record jumps to the next iteration. Leaving the
                        ' Try this way still runs the Finally block.
                        GoTo suiv_court
                    End If

                End If

            Catch ex As Exception
                ' The report combines the method name, the error number, the line from Erl and the
                ' line of the first stack frame; the loop then continues with the next row.
                Dim st As New StackTrace(ex, True)
                ' określenie wiersza, w którym jest wykonywana metoda.

                error_rapport([Reflection].MethodBase.GetCurrentMethod().Name, Err.Number & " ligne: " & Erl() & " stackline: " & st.GetFrame(0).GetFileLineNumber.ToString & " : " & ex.Message)
                GoTo suiv_court
            Finally
                ' Runs once for every row handled in the Try. ConnectDatabase is not called again
                ' inside the loop, and the statements above go only to the file.
                DisconnectDatabase()
            End Try

suiv_court:

        Next

        ' Selecting the first row and recomputing repere from the current cell sets the starting
        ' row for the next run.
        ContactGrid.Rows(0).Cells(0).Selected = True

        repere = (ContactGrid.CurrentCellAddress.Y + 1).ToString

        lblcompteur.Text = CStr(repere) & " / " & CStr(ContactGrid.Rows.Count)

        MsgBox(CStr(nb) & " données financières ajoutées")

        btnarreter.Enabled = False

        Label8.Visible = False

        ' Restarts the reverse process closed at the start of the method.
        If proc_inverse Then
            relance_inverse()
        End If

    End Sub

End Class
