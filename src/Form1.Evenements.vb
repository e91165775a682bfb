Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Threading
Imports System.Windows.Forms
Imports System.IO
Imports System.ComponentModel
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Truncates both collection files and writes only the header row, using code page 1252 so
    ''' accented French text stays single-byte; the tab file and the semicolon CSV keep the same
    ''' eleven columns in the same order.
    ''' </summary>
    Private Sub boutsuppr_dern_Click(sender As Object, e As EventArgs) Handles boutsuppr_dern.Click
        Dim MonFichier As New StreamWriter((mesdocs & "\collecte.txt"), False, System.Text.Encoding.GetEncoding(1252))
        Dim MonFichiercsv As New StreamWriter((mesdocs & "\collecte.csv"), False, System.Text.Encoding.GetEncoding(1252))
        MonFichier.WriteLine("Nom" & ControlChars.Tab & "adresse" & ControlChars.Tab & "cp" & ControlChars.Tab & "ville" & ControlChars.Tab & "tel" & ControlChars.Tab & "fax" & ControlChars.Tab & "mobile" & ControlChars.Tab & "mail" & ControlChars.Tab & "siteweb" & ControlChars.Tab & "activ" & ControlChars.Tab & "comment" & ControlChars.Tab)
        MonFichiercsv.WriteLine("Nom" & ";" & "adresse" & ";" & "cp" & ";" & "ville" & ";" & "tel" & ";" & "fax" & ";" & "mobile" & ";" & "mail" & ";" & "siteweb" & ";" & "activ" & ";" & "comment" & ";")
        MonFichier.Close()
        MonFichiercsv.Close()

    End Sub
    Private Sub tbcompte_MouseUp(sender As Object, e As MouseEventArgs) Handles tbcompte.MouseUp
        relance()
    End Sub

    ''' <summary>
    ''' Rechecks for a next page and loads it if one exists, letting paging be restarted by hand
    ''' from the tbcompte control.
    ''' </summary>
    Private Sub relance()
        verifsuiv()
        If loquace = True Then
            Console.WriteLine("relance" & vbCrLf)
        End If
        If suiv = True Then
            pagesuivante()
        End If

    End Sub
    ''' <summary>
    ''' Disables itself on the first tick, and exits at once when arret is set.
    ''' </summary>
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs)
        If arret = True Then Timer1.Enabled = False : Exit Sub

        Timer1.Enabled = False

    End Sub
    Private Sub lblticket_Click(sender As System.Object, e As System.EventArgs) Handles lblticket.Click
        Dim site = "https://www.editeur.example/nos-solutions-pages-jaunes.php"
        Process.Start(site)
    End Sub
    ''' <summary>
    ''' Toggles lblpatience on each tick so it blinks; each Exit Sub keeps the second test from
    ''' undoing the change just made.
    ''' </summary>
    Private Sub Timer2_Tick(sender As System.Object, e As System.EventArgs)
        If lblpatience.Visible = False Then
            lblpatience.Visible = True
            Exit Sub
        End If
        If lblpatience.Visible = True Then
            lblpatience.Visible = False
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' In rubric mode only one department may be checked. Undoing e.Item.Checked raises
    ''' ItemChecked again, but the count has then dropped back to one, so the message is not
    ''' repeated.
    ''' </summary>
    Private Sub lvdept_ItemChecked(ByVal sender As Object, _
ByVal e As ItemCheckedEventArgs) Handles lvdept.ItemChecked

        If mode_rub And lvdept.CheckedItems.Count > 1 Then
            MsgBox("un seul département à la fois en mode rubriques...mise à jour en cours pour les enchaînements de départements")
            e.Item.Checked = False
        End If
        If StreetTextBox.TextLength > 1 Or txtcp.TextLength > 1 Then
            If lvdept.CheckedItems.Count > 1 Then
                MsgBox("1 seul département si vous précisez la rue ou la ville")
                e.Item.Checked = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Fills WB4's what and where fields with the sector text and a fixed place value. It then
    ''' checks each sousrublist item whose text equals the part of an input value running from
    ''' character 11 up to the "##" searched from position 11: for "abcdefghijPlombier##x", pos2 is
    ''' 19 and Mid takes 8 characters, giving "Plombier".
    ''' </summary>
    Private Sub WB4_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        Dim nbrub, pos2 As Integer
        If txtrub2.Text.Length > 0 Then
            WB4.Document.GetElementById("quoiqui").SetAttribute("classname", "")
            WB4.Document.GetElementById("quoiqui").SetAttribute("value", txtrub2.Text)
            WB4.Document.GetElementById("ou").SetAttribute("classname", "")
            WB4.Document.GetElementById("ou").SetAttribute("value", "13")
            If trouveok = False Then

                ' Exit For limits the click to the first button in WB4's document.
                For Each Span As HtmlElement In WB4.Document.GetElementsByTagName("button")
                    Span.InvokeMember("click")
                    Exit For
                Next
                trouveok = True

            End If
        End If


        For Each Div As HtmlElement In WB4.Document.GetElementsByTagName("input")
            If InStr(11, Div.GetAttribute("value"), "##") > 0 Then
                pos2 = InStr(11, Div.GetAttribute("value"), "##")

                For nbrub = 0 To sousrublist.Items.Count - 1
                    If sousrublist.Items.Item(nbrub).Text = Mid(Div.GetAttribute("value"), 11, pos2 - 11) Then
                        sousrublist.Items.Item(nbrub).Checked = True


                    End If

                Next
            End If
        Next
    End Sub
    Private Sub EffacerCookiesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EffacerCookiesToolStripMenuItem.Click
        DeleteCookies()
    End Sub

    ''' <summary>
    ''' Shows the OS name and version, with the bitness taken from Is64BitOperatingSystem.
    ''' </summary>
    Private Sub SystèmeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SystèmeToolStripMenuItem.Click
        If System.Environment.Is64BitOperatingSystem = True Then
            MsgBox(My.Computer.Info.OSFullName.ToString & " / " & My.Computer.Info.OSVersion.ToString & " / 64bits")
        Else
            MsgBox(My.Computer.Info.OSFullName.ToString & " / " & My.Computer.Info.OSVersion.ToString & " / 32bits")
        End If
    End Sub

    Private Sub ConseilsDutilisationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConseilsDutilisationToolStripMenuItem.Click
        Browser.Visible = False
    End Sub

    ''' <summary>
    ''' Only shows the browser again; the menu items and btnconseils hide it.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Browser.Visible = True
    End Sub

    Private Sub btnconseils_Click(sender As Object, e As EventArgs) Handles btnconseils.Click
        Browser.Visible = False
    End Sub

    Private Sub ConseilsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConseilsToolStripMenuItem.Click
        Browser.Visible = False
    End Sub

    ''' <summary>
    ''' Enter starts rechercherub only in sector mode and with at least three characters typed.
    ''' </summary>
    Private Sub txtrub2_KeyUp(sender As Object, e As KeyEventArgs) Handles txtrub2.KeyUp
        If e.KeyCode = Keys.Enter Then
            If txtrub2.TextLength > 2 And mode_rub = True Then
                rechercherub()
            End If
        End If
    End Sub

    ''' <summary>
    ''' In sector mode, calls nettoie_rub first, then lists every checked sub-sector one per line,
    ''' followed by their count; any exception is caught and nothing is shown.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs)
        Try
            Dim libsouscat As String
            If mode_rub = True Then
                nettoie_rub()
            End If
            libsouscat = ""

            For ij As Integer = 0 To sousrublist.CheckedItems.Count - 1

                libsouscat = libsouscat & sousrublist.CheckedItems.Item(ij).Text & vbCrLf

            Next

            MsgBox(libsouscat & vbCrLf & sousrublist.CheckedItems.Count)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Pumps pending window messages on each tick so the form keeps responding during long work.
    ''' </summary>
    Private Sub Timer3_Tick(sender As Object, e As EventArgs)
        Application.DoEvents()
    End Sub
    Private Sub MenuStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MenuStrip1.ItemClicked

    End Sub

    ''' <summary>
    ''' Drives the whole run. Each completed page of Browser is tested for a version notice or a
    ''' block, parsed for the chosen target, and then either the next page is requested or the
    ''' current department, sector or run is closed.
    ''' </summary>
    Private Sub WB1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles Browser.DocumentCompleted
        ' End stops the whole process at once, without running any later step.
        If InStr(Browser.DocumentText, "Vous utilisez une version obsol") <> 0 Then
            MsgBox("Zenbeno va se fermer. Relancez-le! Merci")
            End
        End If

        ' Before a search has started, a block page or a captcha URL shows the message once, and
        ' detection_robot stops later pages from repeating it; in every case the handler returns
        ' here.
        If demarrage <> True Then
            If (InStr(Browser.DocumentText, "You have been blocked") Or InStr(e.Url.AbsolutePath, "captcha")) And detection_robot = False Then
                MsgBox(" Détection robot, répondez aux questions! " & vbCrLf & vbCrLf & " ou relancez Zenbeno en changeant le serveur de votre VPN..." & vbCrLf & vbCrLf & "CONSULTEZ-NOUS SUR editeur.example POUR OBTENIR UN VPN")


                detection_robot = True
                Exit Sub
            Else
                Exit Sub

            End If
        End If


        If InStr(e.Url.AbsolutePath, "chercher") Or InStr(e.Url.AbsolutePath, "pagesblanches") Then

            If licence = False Then
                rotation = rotation + 1
            End If

        End If

        ' cible chooses the parser: PB handles white-pages paths with collectedatapb, and PJ
        ' handles search paths with collectedata3. After parsing, WB1busy(5), verifsuiv and
        ' updatevar run in that order, so suiv reflects the page just read.
        Select Case cible
            Case "PB"
                If InStr(e.Url.AbsolutePath, "pagesblanches") <> 0 Then
                    collectedatapb()

                    loaded = False

                    WB1busy(5)
                    verifsuiv()
                    updatevar()
                End If

            Case "PJ"

                If InStr(e.Url.AbsolutePath, "chercher") <> 0 Then

                    collectedata3()

                    loaded = False
                    WB1busy(5)
                    verifsuiv()
                    updatevar()

                Else

                End If

        End Select

        If suiv = True Then

            ' Exit Sub keeps the following white-pages test from asking for a second next page.
            If cible = "PJ" And InStr(e.Url.AbsolutePath, "chercher") Then
                pagesuivante()
                Exit Sub
            End If

            If InStr(e.Url.AbsolutePath, "pagesblanches") Then

                pagesuivante()
            Else


            End If

        Else

            btnconseils.Visible = True
            ' A white-pages run is a single sequence, so it ends here: collecte.txt is copied over
            ' sauve.txt as the backup, and attente_table(7) runs.
            If cible = "PB" Then
                demarrage = False
                updatevar()
                IO.File.Copy(mesdocs & "\collecte.txt", mesdocs & "\sauve.txt", True)
                attente_table(7)
                Exit Sub
            End If

            spanencours = 0

            ' Outside sector mode, the finished department is unchecked and trouver starts the
            ' next checked one, which becomes current; with deptencours at 3, item index 2 is
            ' unchecked. When none is left, the run ends below.
            If deptencours > 0 And lvdept.CheckedItems.Count > 0 And mode_rub = False Then
                lvdept.Items(deptencours - 1).Checked = False
                If lvdept.CheckedItems.Count > 0 Then
                    deptencours = lvdept.CheckedItems(0).Index + 1 : deptencourstxt = lvdept.CheckedItems(0).Text
                    btnrech.Text = "LANCER"
                    trouver()
                    Exit Sub
                End If
            End If

            ' A sector that gave no results passes to the next sector while departments remain
            ' checked.
            If pasresultat = True And lvdept.CheckedItems.Count > 0 Then
                pasresultat = False
                rubsuivante()
                Exit Sub
            End If

            ' With no department left checked, the run is complete: backup copy, upload for PJ,
            ' all regions and departments cleared, counters reset.
            If lvdept.CheckedItems.Count = 0 Then
                ' The DoEvents calls around the copy let the form repaint while the file is
                ' written.
                Application.DoEvents()
                IO.File.Copy(mesdocs & "\collecte.txt", mesdocs & "\sauve.txt", True)
                Application.DoEvents()
                If cible = "PJ" Then
                    If loquace = True Then Console.WriteLine("fin")
                    uploading()
                    For h As Integer = 0 To lvreg.Items.Count - 1
                        lvreg.Items.Item(h).Checked = False
                    Next
                    For h As Integer = 0 To lvdept.Items.Count - 1
                        lvdept.Items.Item(h).Checked = False
                    Next
                    rotation = 0
                    rubcomplete = False
                    demarrage = False

                    updatevar()

                    ' msgfin_affiche is set right after, so attente_table(8) appears only once.
                    If msgfin_affiche = False Then attente_table(8)
                    msgfin_affiche = True

                Else

                End If
            Else

            End If
        End If

    End Sub

    ''' <summary>
    ''' Convert.ToInt32 rounds the Decimal to the nearest even integer, so 2.5 becomes 2.
    ''' SaveSetting stores the value in the per-user VB settings under ZENBENO/Options, so it
    ''' survives a restart.
    ''' </summary>
    Private Sub NumDelai_ValueChanged(sender As Object, e As EventArgs) Handles NumDelai.ValueChanged
        delai_entre_pages = Convert.ToInt32(NumDelai.Value)
        SaveSetting("ZENBENO", "Options", "delai_entre_pages", NumDelai.Value)
    End Sub

    Private Sub lblpatience_Click(sender As Object, e As EventArgs) Handles lblpatience.Click

    End Sub

    ''' <summary>
    ''' The designer components are released before the base form, and Finally makes sure the base
    ''' Dispose runs even if a component throws.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
