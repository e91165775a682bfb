Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports MySql.Data.MySqlClient

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Scrapes the result page now shown in Browser. Each LI whose class contains "bi bi-generic"
    ''' is one listing, and its descendants fill the name, address, phone and ident fields. One row
    ''' per listing is appended to collecte.txt and collecte.csv, then the fields are reset before
    ''' the next LI. After the last LI it calls DeleteCookies and then verifresults. Descendants are
    ''' scanned in document order, so a field read late in a listing, such as ident, is not yet set
    ''' when an earlier element uses it.
    ''' </summary>
    Private Sub collectedatapb()
        Dim compterapp As Integer = 0
        Dim iter As Integer = 0
        Dim ident As String = ""
        Dim nom As String = ""
        Dim motcl As String = ""
        Dim adr2 As String = ""
        Dim ville As String = ""
        Dim dernier As String = ""
        Dim comment As String = ""
        Dim url As String = ""
        Dim adr As String = ""
        Dim cdv As String = ""
        Dim cp2 As String = ""
        Dim adr3 As String = ""
        Dim tel1 As String = ""
        Dim fax As String = ""
        Dim tel2 As String = ""
        Dim vil As String = ""
        Dim premier As Boolean

        ' The LI collection is taken once, from the document loaded when the method starts.
        Dim coll_adresse As HtmlElementCollection = Browser.Document.GetElementsByTagName("LI")
        Dim motif_adresse As String = ""
        Dim motif_adresse2 As String = ""
        Dim qrySQL As String = ""

        SqlString = ""
        Dim SQL As String = ""

        ' From here any runtime error skips to the next statement, so a missing attribute, a bad
        ' Mid length or a failed query does not stop the scan; the affected field just keeps its
        ' last value.
        On Error Resume Next
        For Each currentElement As HtmlElement In coll_adresse

            Dim elem_url As HtmlElement
            ' InStr returns the 1-based position or 0, and a non-zero position counts as True.
            If InStr(currentElement.GetAttribute("classname"), "bi bi-generic") Then
                compterapp = compterapp + 1
                tbcompte.Refresh()

                ' arret is set by btnarret_Click and tested once per listing, so a stop request
                ' ends the run at the next listing boundary and the current listing is not
                ' written.
                If arret = True Then
                    Exit For

                End If

                ' "*" returns every descendant, nested ones included, and each test below looks at
                ' one element, so a single element can feed more than one field.
                For Each elem_url In currentElement.GetElementsByTagName("*")


                    If (elem_url.GetAttribute("tagname") = "H3") Then
                        nom = elem_url.InnerText
                        nom = Replace(nom, vbCr, "")
                        ' Removes spaces in pairs: "a    b" (four spaces) becomes "ab" and "a   b"
                        ' (three spaces) becomes "a b".
                        nom = Replace(nom, "  ", "")
                        nom = Trim(nom)
                        If loquace = True Then

                            Console.WriteLine("nom :" & nom)

                        End If

                    End If


                    If InStr(elem_url.GetAttribute("classname"), "bi-address small") Then

                        ' RightToLeft returns the last five-digit run, so in "12 rue X 75001
                        ' Paris" the postcode is "75001" even if an earlier number is present.
                        cdv = RegularExpressions.Regex.Match(elem_url.InnerText, "[0-9]{5}", RegularExpressions.RegexOptions.RightToLeft).ToString
                        If cdv.Length = 0 Then
                            ' With no postcode, cdv falls back to cp2, the previous listing's
                            ' postcode saved before the reset, and the text is split at its first
                            ' comma instead. "12 rue X, Paris" gives adr "12 rue X" and adr3 "
                            ' Paris". With no comma, Mid gets a length of -1 and raises an error,
                            ' which the error mode skips, leaving adr unchanged.
                            cdv = cp2
                            adr3 = Mid(elem_url.InnerText, InStr(1, elem_url.InnerText, ",") + 1)
                            adr = Trim(Mid(elem_url.InnerText, 1, InStr(1, elem_url.InnerText, ",") - 1))
                        Else
                            ' With "12 rue X 75001 Paris", InStr finds the postcode at 10. adr3
                            ' starts at 16, skipping five digits and a space, and gives "Paris";
                            ' adr takes the first 8 characters, "12 rue X". InStr finds the first
                            ' occurrence of cdv while the regex took the last one, so a repeated
                            ' number splits at the earlier spot.
                            adr3 = Mid(elem_url.InnerText, InStr(1, elem_url.InnerText, cdv) + 6)
                            adr = Trim(Mid(elem_url.InnerText, 1, InStr(1, elem_url.InnerText, cdv) - 2))
                        End If
                        ' Drops the link captions that follow the town before the whitespace
                        ' cleanup.
                        adr3 = Replace(adr3, "+ d'adresses", "")
                        adr3 = Replace(adr3, " Voir le plan", "")
                        adr3 = Trim(adr3)
                        adr3 = Replace(adr3, vbCrLf, "")
                        adr3 = Replace(adr3, vbLf, "")
                        adr3 = Replace(adr3, vbCr, "")
                        adr3 = Replace(adr3, "  ", "")
                        adr = Replace(adr, ",", "")
                        adr = Replace(adr, vbCrLf, "")
                        adr = Replace(adr, vbCr, "")
                        adr = Replace(adr, vbLf, "")
                        adr = Replace(adr, "  ", "")
                        adr = Replace(adr, """", "")
                        ' Keeps only what follows the first colon, so "Adresse : 12 rue X" becomes
                        ' " 12 rue X"; the leading space is not trimmed again.
                        If InStr(adr, ":") Then
                            adr = Mid(adr, InStr(adr, ":") + 1)
                        End If

                        If loquace = True Then
                            Console.WriteLine("adresse :" & adr & " " & cdv & " " & adr3)
                        End If
                    End If

                    If InStr(elem_url.GetAttribute("classname"), "tel-zone noTrad") Then

                        ' Only a zone labelled "Tél" gives tel1 and triggers the email lookup;
                        ' mobile and fax are read from the same element below.
                        If InStr(elem_url.InnerText, "Tél") Then
                            ' Spaces are removed before matching, so the pattern takes ten
                            ' consecutive digits: "01 23 45 67 89" gives "0123456789".
                            tel1 = RegularExpressions.Regex.Match(Replace(elem_url.InnerText, " ", ""), "[0-9 ]{10}").ToString
                            tel1 = Replace(tel1, " ", "")
                            ' Match(...).ToString yields an empty string rather than Nothing when
                            ' nothing matches, so this test turns on chkemails alone.
                            If Not IsNothing(tel1) And chkemails.Checked = True Then

                                ' ident comes from the "pros/" link and is cleared after each
                                ' listing, so the ident filter applies only when that link comes
                                ' before the phone zone in the listing. LIKE without wildcards
                                ' acts as an exact comparison, and LENGTH(email) > 5 skips
                                ' near-empty values.
                                If Len(ident) > 1 Then
                                    SQL = "SELECT email FROM telsmails WHERE tel LIKE @tel AND ident LIKE @ident AND LENGTH(email) > 5"
                                Else
                                    SQL = "SELECT email FROM telsmails WHERE tel LIKE @tel AND LENGTH(email) > 5"

                                End If
                                ConnectDatabase()
                                Dim commande As New MySqlCommand(SQL, conn)
                                commande.Parameters.AddWithValue("@tel", tel1)
                                If Len(ident) > 1 Then commande.Parameters.AddWithValue("@ident", ident)
                                Dim dr As MySqlDataReader = Nothing
                                dr = commande.ExecuteReader
                                If Not IsNothing(dr) AndAlso dr.HasRows Then
                                    ' Every returned row is read and each one overwrites mail, so
                                    ' with several matches the last row wins.
                                    While dr.Read = True

                                        If licence Then
                                            'version enregistrée
                                            mail = dr.Item(0).ToString
                                        Else
                                            If mail.Length > 5 Then

                                                mail = Mid(dr.Item(0).ToString, 1, 3) & "..."

                                            End If

                                        End If


                                    End While
                                Else
                                    mail = ""

                                End If
                                dr.Close()
                                DisconnectDatabase()
                                If loquace = True Then

                                    Console.WriteLine("sql :" & SQL)

                                End If
                                ' Lets pending UI events run, including a click on the stop
                                ' button.
                                Application.DoEvents()

                            End If

                        End If

                        ' "obile" and "ax" match with either case of the first letter ("Mobile",
                        ' "mobile", "Fax", "fax"); "ax" also matches any other text containing
                        ' those two letters.
                        If InStr(elem_url.InnerText, "obile") Then
                            tel2 = RegularExpressions.Regex.Match(Replace(elem_url.InnerText, " ", ""), "[0-9 ]{10}").ToString
                            tel2 = Replace(tel2, " ", "")
                        End If
                        If InStr(elem_url.InnerText, "ax") Then
                            fax = RegularExpressions.Regex.Match(Replace(elem_url.InnerText, " ", ""), "[0-9 ]{10}").ToString
                            fax = Replace(fax, " ", "")
                        End If

                        If loquace = True Then
                            Console.WriteLine("tel:" & tel1 & " mobile:" & tel2 & " fax:" & fax)

                        End If

                    End If

                    If InStr(elem_url.GetAttribute("href"), "pros/") Then

                        ' RightToLeft takes the last run of 8 to 10 digits in the link, so
                        ' ".../pros/12345678" gives "12345678".
                        ident = RegularExpressions.Regex.Match(elem_url.GetAttribute("href"), "[0-9]{8,10}", RegularExpressions.RegexOptions.RightToLeft).ToString

                        If loquace = True Then

                            Console.WriteLine("ident:" & ident & vbCrLf)

                        End If

                    End If


                Next

                lblencours.Text = tel1
                lblencours.Refresh()
                ' btnrech_Click resets nbcapt to 0, so it counts listings across all pages of one
                ' run.
                nbcapt += 1
                tbcompte.Text = nbcapt.ToString
                tbcompte.Refresh()

                ' An unlicensed run writes only while nbcapt is below 21, that is, the first 20
                ' listings; from the 21st on, only the message is shown.
                If (licence Or (Not licence And nbcapt < 21)) Then

                    ' For every listing, both files are opened in append mode with Windows code
                    ' page 1252, and each branch below closes them.
                    Dim sw_total As New StreamWriter(mesdocs & "\collecte.txt", True, Encoding.GetEncoding(1252))
                    Dim sw_totalcsv As New StreamWriter(mesdocs & "\collecte.csv", True, Encoding.GetEncoding(1252))

                    ' Rows are written only when the postcode's numeric value is above 999.
                    ' "01000" gives 1000 and passes, while an empty cdv gives 0 and the listing is
                    ' dropped.
                    If Val(cdv) > 999 Then

                        ' Both branches write the same two rows, so whether mail contains "@" does
                        ' not change the output. The column order matches the header row written
                        ' by SupprimerCaptureToolStripMenuItem_Click. url, dernier and comment are
                        ' never set in this method and stay empty.
                        If InStr(mail, "@") Then
                            sw_total.WriteLine(nom & vbTab & adr & vbTab & cdv & vbTab & adr3 & vbTab & tel1 & vbTab & fax & vbTab & tel2 & vbTab & mail & vbTab & url & vbTab & dernier & vbTab & comment & vbTab)

                            sw_totalcsv.WriteLine(nom & ";" & adr & ";" & cdv & ";" & adr3 & ";" & tel1 & ";" & fax & ";" & tel2 & ";" & mail & ";" & url & ";" & dernier & ";" & comment & ";")
                            sw_total.Close()
                            sw_totalcsv.Close()
                        Else

                            sw_total.WriteLine(nom & vbTab & adr & vbTab & cdv & vbTab & adr3 & vbTab & tel1 & vbTab & fax & vbTab & tel2 & vbTab & mail & vbTab & url & vbTab & dernier & vbTab & comment & vbTab)

                            sw_totalcsv.WriteLine(nom & ";" & adr & ";" & cdv & ";" & adr3 & ";" & tel1 & ";" & fax & ";" & tel2 & ";" & mail & ";" & url & ";" & dernier & ";" & comment & ";")
                            sw_total.Close()
                            sw_totalcsv.Close()
                        End If

                    Else
                        sw_total.Close()
                        sw_totalcsv.Close()
                    End If

                Else
                    lblpatience.Visible = True
                    lblpatience.Text = "version non activée: sauvegarde terminée"


                End If

                'initialisations variables
                qrySQL = ""
                nom = ""
                motcl = ""
                adr2 = ""
                ville = ""
                dernier = ""
                ident = ""
                comment = ""
                url = ""
                adr = ""
                ' Keeps this listing's postcode before clearing it, as the fallback for the next
                ' listing's address step.
                cp2 = cdv
                cdv = ""
                adr3 = ""
                tel1 = ""
                fax = ""
                tel2 = ""
                mail = ""
                vil = ""
                motif_adresse = ""
                motif_adresse2 = ""
                premier = False

            End If
        Next
        SQL = ""
        SqlString = ""
        ' Runs once after all listings are processed, before verifresults.
        DeleteCookies()

        verifresults()

    End Sub

    Private Sub ExporterVersToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)

    End Sub

    Private Sub GestionDesCapturesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GestionDesCapturesToolStripMenuItem.Click

        bases.Show()

    End Sub

    ''' <summary>
    ''' Copies sauve.txt into a semicolon file chosen by the user, reading and writing code page
    ''' 1252. Under On Error Resume Next, a missing sauve.txt leaves ligne as Nothing, so the target
    ''' file is still created but stays empty.
    ''' </summary>
    Private Sub ExporterDernièreCaptureVersToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExporterDernièreCaptureVersToolStripMenuItem.Click
        On Error Resume Next

        Dim SaveFileDialog1 As New SaveFileDialog
        Dim fichier As String
        SaveFileDialog1.Filter = "Excel|*.csv"

        ' The dialog result is ignored. Cancel leaves FileName empty, so the length test below
        ' treats it as abandoned, as it does any name under 5 characters.
        SaveFileDialog1.ShowDialog()

        'trap annulation oiu fichier non renseigné

        If SaveFileDialog1.FileName.Length < 5 Then
            MsgBox("opération abandonnée")

        Else
            fichier = SaveFileDialog1.FileName
            Dim Reader As New StreamReader(mesdocs & "\sauve.txt", System.Text.Encoding.GetEncoding(1252))
            Dim Writer As New StreamWriter(fichier, False, System.Text.Encoding.GetEncoding(1252))

            Dim ligne As String

            ligne = Reader.ReadLine()
            While ligne IsNot Nothing

                ' Every tab becomes a semicolon, so "a<tab>b<tab>" becomes "a;b;".
                Writer.WriteLine(Replace(ligne, vbTab, ";"))
                ligne = Reader.ReadLine()

            End While

            Reader.Close()
            Writer.Close()

        End If

    End Sub

    ''' <summary>
    ''' Finally brings bases to the front whether or not Show raised an error.
    ''' </summary>
    Private Sub btngestion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btngestion.Click
        Try
            bases.Show()
        Catch ex As Exception
            error_rapport(System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Number & " ligne: " & Erl() & " : " & ex.Message)
            MsgBox(Err.Description)
        Finally
            bases.BringToFront()
        End Try

    End Sub

    ''' <summary>
    ''' Toggles every sub-rubric check, using the button caption as the current state. suspend stays
    ''' True while items change, so sousrublist_ItemCheck skips its per-item work. It goes back to
    ''' False on the last item only after that item's state is set, so no item triggers the handler.
    ''' An empty list does nothing.
    ''' </summary>
    Private Sub Btnrub_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RubricButton.Click
        Try


            If sousrublist.Items.Count > 0 Then


                Me.Cursor = Cursors.WaitCursor

                If RubricButton.Text = "cocher tout" Then
                    suspend = True
                    chksuspend.Checked = suspend
                    For iter As Integer = 0 To sousrublist.Items.Count - 1

                        sousrublist.Items(iter).Checked = True
                        If iter = sousrublist.Items.Count - 1 Then
                            suspend = False
                            chksuspend.Checked = suspend

                        End If

                    Next
                    RubricButton.Text = "décocher tout"
                Else
                    suspend = True
                    chksuspend.Checked = suspend
                    For iter As Integer = 0 To sousrublist.Items.Count - 1

                        sousrublist.Items(iter).Checked = False
                        If iter = sousrublist.Items.Count - 1 Then
                            suspend = False
                            chksuspend.Checked = suspend

                        End If
                    Next
                    RubricButton.Text = "cocher tout"
                End If

                Me.Cursor = Cursors.Default
            End If


        Catch ex As Exception
            Dim stTrace As New StackTrace(True)
            ' A trace built from the exception lists the throwing frame first, so GetFrame(0)
            ' reports the line where the error arose.
            stTrace = New StackTrace(ex, True)
            error_rapport(System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Number & " ligne: " & Erl() & " stackline: " & stTrace.GetFrame(0).GetFileLineNumber.ToString & " : " & ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try


    End Sub


    Private Sub AboutZenbenoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutZenbenoToolStripMenuItem.Click
        AboutBox.Show()
    End Sub

    ''' <summary>
    ''' Prompts for the licence key, prefilled from the first line of licence_zenbeno.txt when that
    ''' file exists, and saves it over the file. It then unlocks the zenbeno row whose auth equals
    ''' the key, stores this processor id and the application version in it, and calls controle
    ''' last.
    ''' </summary>
    Private Sub ActiverToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActiverToolStripMenuItem.Click

        Dim cpuid As String = nsProcessorID.CPUId.GetProcessorId()

        Dim fichier_licence As String
        If System.IO.File.Exists(mesdocs & "\licence_zenbeno.txt") Then
            Dim lignes_licence As String() = System.IO.File.ReadAllLines(mesdocs & "\licence_zenbeno.txt")
            Dim serial As String = lignes_licence(0)
            fichier_licence = InputBox("N° licence (33 caractères)", "Enregistrement", serial)

        Else
            fichier_licence = InputBox("N° licence (33 caractères)", "Enregistrement", "")
        End If


        ' InputBox returns an empty string on Cancel, and that empty value is still written and
        ' used as the auth key below.
        Dim SW8 As New StreamWriter(mesdocs & "\licence_zenbeno.txt")
        SW8.WriteLine(fichier_licence)
        SW8.Close()

        ConnectDatabase()
        Dim SQL1 As String = "UPDATE zenbeno SET locked = '0', cpu = @cpu, version = @version WHERE auth = @auth"
        Dim MyCmd As New MySqlCommand
        With MyCmd
            .Connection = conn
            .CommandType = CommandType.Text
            .CommandText = SQL1
            .Parameters.AddWithValue("@cpu", cpuid)
            .Parameters.AddWithValue("@version", My.Application.Info.Version.ToString)
            .Parameters.AddWithValue("@auth", fichier_licence)
            .ExecuteNonQuery()
        End With
        DisconnectDatabase()
        controle()

    End Sub

    ''' <summary>
    ''' Locks the row only when its auth equals the first line of licence_zenbeno.txt and its cpu
    ''' equals this processor's id, so a key bound to another machine is left as it is. If the file
    ''' is missing, ReadAllLines throws and the error is reported.
    ''' </summary>
    Private Sub DésactiverToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DésactiverToolStripMenuItem.Click
        Try


            Dim fichier_licence As String

            Dim lignes_licence As String() = System.IO.File.ReadAllLines(mesdocs & "\licence_zenbeno.txt")

            Dim serial As String = lignes_licence(0)
            Dim cpuid As String = nsProcessorID.CPUId.GetProcessorId()
            fichier_licence = InputBox("N° licence (33 caractères)", "Désactivation", serial)
            ConnectDatabase()
            Dim SQL1 As String = "UPDATE zenbeno SET locked = '1' WHERE auth = @auth AND cpu = @cpu"

            Dim MyCmd As New MySqlCommand
            With MyCmd
                .Connection = conn
                .CommandType = CommandType.Text
                .CommandText = SQL1
                .Parameters.AddWithValue("@auth", serial)
                .Parameters.AddWithValue("@cpu", cpuid)
                .ExecuteNonQuery()
            End With
            DisconnectDatabase()
            controle()

        Catch ex As Exception
            Dim stTrace As New StackTrace(True)
            stTrace = New StackTrace(ex, True)
            error_rapport(System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Number & " ligne: " & Erl() & " stackline: " & stTrace.GetFrame(0).GetFileLineNumber.ToString & " : " & ex.Message)

        Finally
            ' Closes the connection only if an exception left it open; on success
            ' DisconnectDatabase has already run.
            If conn.State = ConnectionState.Open Then
                DisconnectDatabase()

            End If
        End Try
    End Sub

    Private Sub AcheterToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AcheterToolStripMenuItem.Click
        System.Diagnostics.Process.Start("https://www.vendor.example/achetez-nos-logiciels.php")

    End Sub


    ''' <summary>
    ''' Enter in the keyword box runs the same path as clicking btnrech.
    ''' </summary>
    Private Sub txtrub_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtrub.KeyUp
        If e.KeyCode = Keys.Enter Then
            btnrech_Click(sender, e)
        End If

    End Sub


    ''' <summary>
    ''' Copies the shared state flags into their checkboxes; callers run it after changing flags so
    ''' the display follows.
    ''' </summary>
    Private Sub updatevar()
        boxsuiv.Checked = suiv
        boxbtvalider.Checked = btvalider
        boxbttrouver.Checked = bttrouver
        boxdemarrage.Checked = demarrage
        boxrubcomplete.Checked = rubcomplete
        boxloaded.Checked = loaded
        chksuspend.Checked = suspend
    End Sub


    Private Sub DossierProgrammeToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DossierProgrammeToolStripMenuItem.Click
        System.Diagnostics.Process.Start("Explorer.exe", mesdocs)

    End Sub

    Private Sub FichierToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles FichierToolStripMenuItem.Click


    End Sub


    ''' <summary>
    ''' SaveSetting stores the Boolean as text under the ZENBENO application's Options section of
    ''' the VB program settings in the registry.
    ''' </summary>
    Private Sub chkemails_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkemails.CheckedChanged
        SaveSetting("ZENBENO", "Options", "emails", chkemails.Checked)

    End Sub

    ''' <summary>
    ''' Only raises the flag, which collectedatapb checks once per listing. The location lists that
    ''' verifvalidation locked are re-enabled at once.
    ''' </summary>
    Private Sub btnarret_Click(sender As System.Object, e As System.EventArgs) Handles btnarret.Click
        arret = True

        lvdept.Enabled = True
        lvreg.Enabled = True
        lblpatience.Text = "...Arrêt en cours...Patientez..."

    End Sub

    ''' <summary>
    ''' Unchecks every department, then maps a postcode to the list. The first two digits minus one
    ''' give a zero-based index, so "13001" checks item 12. Items 74 to 93 hold twenty Paris
    ''' entries, so departments after 75 sit 19 places further on: "76000" gives 75 and checks item
    ''' 94. A 5-character Paris postcode checks the item whose text begins with it. A code such as
    ''' "2A004" passes Val, which reads 2, but makes Convert.ToInt32 throw.
    ''' </summary>
    Private Sub txtcp_TextChanged(sender As System.Object, e As System.EventArgs)
        If Val(txtcp.Text) > 0 Then
            For niter As Integer = 0 To lvdept.Items.Count - 1
                lvdept.Items(niter).Checked = False
            Next
            Dim idept As Integer = Convert.ToInt32(Mid(txtcp.Text, 1, 2)) - 1

            If txtcp.TextLength > 4 And Mid(txtcp.Text, 1, 2) <> "75" And cible = "PJ" Then
                Select Case idept
                    Case Is < 74
                        lvdept.Items(idept).Checked = True
                    Case Is > 74
                        lvdept.Items(idept + 19).Checked = True
                    Case 74
                        For niter As Integer = 74 To 93
                            lvdept.Items(niter).Checked = True

                        Next
                End Select
            ElseIf txtcp.TextLength = 5 And cible = "PJ" Then
                For niter As Integer = 0 To lvdept.Items.Count - 1
                    If Mid(lvdept.Items(niter).Text, 1, 5) = txtcp.Text Then
                        lvdept.Items(niter).Checked = True
                    End If
                Next
            End If
        End If

    End Sub


    Private Sub btnraz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetButton.Click
        razvar()

    End Sub

    ''' <summary>
    ''' First waits 1 second through Delay, then polls until loaded becomes True or dblSecs more
    ''' seconds pass. The 1/86400-second addition lengthens the deadline by only about 12
    ''' microseconds. DoEvents lets the message loop run inside the wait, so other handlers can
    ''' update loaded.
    ''' </summary>
    Public Sub delay_loaded(ByVal dblSecs As Double)
        Delay(1, "delay_loaded 2783")

        Dim timToStop As Date

        timToStop = Now
        timToStop = timToStop.AddSeconds((1 / 86400))
        timToStop = timToStop.AddSeconds(dblSecs)

        Do Until loaded = True
            If Now > timToStop Then Exit Do
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' With checked items, the list is sorted on column 1, which sousrublist_ItemCheck fills with
    ''' "1" or "0". Otherwise each click flips column 0 between ascending and descending. Sort runs
    ''' with the comparer already in place, and assigning a new ListViewItemSorter makes the
    ''' ListView sort again with the new one.
    ''' </summary>
    Private Sub sousrublist_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles sousrublist.ColumnClick

        If sousrublist.CheckedItems.Count > 0 Then
            sortColumn = 1
            sousrublist.Sorting = SortOrder.Ascending

        Else
            sortColumn = 0
            If sousrublist.Sorting = SortOrder.Descending Then
                sousrublist.Sorting = SortOrder.Ascending

            Else
                sousrublist.Sorting = SortOrder.Descending

            End If

        End If
        sousrublist.Sort()
        sousrublist.ListViewItemSorter = New ListViewItemComparer(sortColumn, sousrublist.Sorting)

    End Sub

    Private Sub sousrublist_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles sousrublist.ItemCheck
        Dim tcochee As Integer


        ' Acts only in rubric mode and when suspend is False, so bulk changes from Btnrub_Click
        ' skip it.
        If suspend = False And mode_rub = True Then

            lblpatience.Text = "Patientez..."
            Me.Cursor = Cursors.WaitCursor


            ' ItemCheck fires before the state changes, so Checked here still holds the previous
            ' state, while e.NewValue holds the coming one.
            If Me.sousrublist.Items(e.Index).Checked = True Then

                sousrublist.Items.Item(e.Index).SubItems.Item(1).Text = "1"
            Else

                sousrublist.Items.Item(e.Index).SubItems.Item(1).Text = "0"

            End If


            ' CheckedItems does not yet include the change, hence the +1 or -1 to predict the new
            ' count.
            If e.NewValue = CheckState.Checked Then
                tcochee = sousrublist.CheckedItems.Count + 1
            Else
                tcochee = sousrublist.CheckedItems.Count - 1


            End If

            sousrublist.Columns(0).Text = nbrecat & " rubriques"
            sortColumn = 1
            sousrublist.Sorting = SortOrder.Ascending
            sousrublist.Sort()
            sousrublist.ListViewItemSorter = New ListViewItemComparer(sortColumn, sousrublist.Sorting)
            lblpatience.Text = ""
        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Keeps only the leading run of checked rubrics: from the first unchecked item onward,
    ''' everything is unchecked. Checks [on, on, off, on] become [on, on, off, off]. When all items
    ''' are checked, the first loop ends at Count and the second does nothing.
    ''' </summary>
    Private Sub nettoie_rub()
        Dim premiernoncoche As Integer
        For premiernoncoche = 0 To sousrublist.Items.Count - 1
            If sousrublist.Items(premiernoncoche).Checked = False Then
                Exit For
            End If
        Next

        For iter As Integer = premiernoncoche To sousrublist.Items.Count - 1

            sousrublist.Items(iter).Checked = False

        Next


    End Sub


    ''' <summary>
    ''' The caption holds the mode. Switching to rubric mode loads rubrics through chargerubriques,
    ''' then unchecks and disables every region. Switching back clears the rubric list and
    ''' re-enables the regions.
    ''' </summary>
    Private Sub btnmode_Click(sender As System.Object, e As System.EventArgs) Handles btnmode.Click
        If btnmode.Text = "Passer en mode rubriques" Then
            mode_rub = True

            sousrublist.Enabled = True
            sousrublist.Visible = True
            RubricButton.Visible = False
            chkmodrub.Checked = mode_rub
            Label5.Text = "mode rubriques"
            Label1.Text = "comme"
            txtrub.Visible = False
            txtrub2.Visible = True
            btncherche.Visible = True
            chargerubriques()
            btnmode.Text = "Passer en mode mot-clé"

            For iter As Integer = 0 To lvreg.Items.Count - 1

                lvreg.Items.Item(iter).Checked = False

            Next
            lvreg.Enabled = False


        Else
            lvreg.Enabled = True
            Label1.Visible = True
            Label1.Text = "Mot-clé"
            Label5.Text = "mode mot-clé"
            txtrub.Visible = True
            txtrub2.Visible = False
            sousrublist.Items.Clear()
            sousrublist.Columns(0).Text = "rubriques"
            btnmode.Text = "Passer en mode rubriques"
            txtrub.Visible = True
            txtrub2.Visible = False
            btncherche.Visible = True

            mode_rub = False

            sousrublist.Enabled = True
            sousrublist.Visible = False
            RubricButton.Visible = True
            chkmodrub.Checked = mode_rub

        End If


    End Sub

    ''' <summary>
    ''' Unlike recherchemot, this also unchecks every rubric that does not contain the text, leaving
    ''' exactly the matches checked.
    ''' </summary>
    Private Sub rechercherub()



        If txtrub2.TextLength < 2 Then
            MsgBox("entrez un mot clé!")
        Else

            For iter As Integer = 0 To sousrublist.Items.Count - 1

                If Not InStr(sousrublist.Items(iter).Text, txtrub2.Text) = 0 Then
                    sousrublist.Items(iter).Checked = True

                Else

                    sousrublist.Items(iter).Checked = False

                End If

            Next

            sousrublist.TopItem = sousrublist.Items(0)


            fini()
        End If

    End Sub
    ''' <summary>
    ''' Needs at least 3 characters, so a 2-character text never reaches rechercherub, whose own
    ''' check refuses only texts shorter than 2.
    ''' </summary>
    Private Sub btncherche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncherche.Click


        If txtrub2.TextLength > 2 And mode_rub = True Then
            rechercherub()

        End If

    End Sub

    ''' <summary>
    ''' Truncates both collecte files, which collectedatapb appends to, and writes only the header
    ''' row. sw_totalcsv writes the tab-separated .txt file and sw_commute the semicolon .csv.
    ''' </summary>
    Private Sub SupprimerCaptureToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupprimerCaptureToolStripMenuItem.Click

        Dim sw_totalcsv As New StreamWriter(mesdocs & "\collecte.txt", False, Encoding.GetEncoding(1252))
        Dim sw_commute As New StreamWriter(mesdocs & "\collecte.csv", False, Encoding.GetEncoding(1252))



        sw_totalcsv.WriteLine("Nom" & vbTab & "adresse" & vbTab & "cp" & vbTab & "ville" & vbTab & "tel" & vbTab & "fax" & vbTab & "mobile" & vbTab & "mail" & vbTab & "siteweb" & vbTab & "activ" & vbTab & "comment" & vbTab)
        sw_commute.WriteLine("Nom" & ";" & "adresse" & ";" & "cp" & ";" & "ville" & ";" & "tel" & ";" & "fax" & ";" & "mobile" & ";" & "mail" & ";" & "siteweb" & ";" & "activ" & ";" & "comment" & ";")


        sw_totalcsv.Close()
        sw_commute.Close()


    End Sub

End Class
