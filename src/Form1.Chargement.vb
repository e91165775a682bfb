Imports System
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports REG = Microsoft.Win32.Registry
Imports System.Diagnostics
Imports System.Reflection
Imports System.Data.SqlClient
Imports System.Threading.Thread

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only while sousrublist is empty, so the sub-category list is captured once, from the
    ''' first results page that shows the filter checkboxes.
    ''' </summary>
    Private Sub capt_sousrub()  ' capture des sous rubriques
        Dim j As Integer
        Dim htmlcolor As String
        Dim nbr As Integer
        If sousrublist.Items.Count = 0 Then
            htmlcolor = ""
            nbr = 0
            ' Any failure while reading the page DOM is skipped, so a partly loaded page yields a
            ' partial or empty list instead of an exception.
            On Error Resume Next
            Dim x As HtmlElementCollection = Browser.Document.Body.GetElementsByTagName("label")
            For Each curElement As HtmlElement In x
                ' The class test needs " checkbox " with a space on each side, so a class name
                ' that merely contains the word does not match.
                If InStr(curElement.GetAttribute("classname").ToString, " checkbox ") Then
                    htmlcolor = curElement.OuterHtml
                    If InStr(htmlcolor, "rubrique") Then
                        ' Keeps the text before the last "(" so the result count is dropped, e.g.
                        ' "Plombiers (123)" becomes "Plombiers " with its trailing space.
                        sousrublist.Items.Add(Mid(curElement.OuterText, 1, InStrRev(curElement.OuterText, "(") - 1))
                    End If
                    nbr += 1
                End If
            Next curElement
            ' Every captured sub-category starts checked, which matches the button caption set
            ' just below.
            For j = 0 To sousrublist.Items.Count - 1
                sousrublist.Items(j).Checked = True
            Next
            RubricButton.Text = "décocher tout"
            lblpatience.Text = "Choisissez les rubriques et cliquez sur le bouton LANCER (Panneau de contrôle gauche) Then"
            lblpatience.Visible = True
            Timer2.Enabled = True
            Timer2.Start()
            ' Suspends the automatic run so the user can choose categories before launching, and
            ' keeps the checkbox in step with the flag.
            AppPaths.suspend = True
            chksuspend.Checked = AppPaths.suspend
        End If
    End Sub

    ''' <summary>
    ''' Seeds the data folder with the template databases and Schema.ini from the install folder.
    ''' File.Copy is only reached when the target is missing, so existing user data is never
    ''' overwritten.
    ''' </summary>
    Private Sub verifdata()
        If Not File.Exists(AppPaths.mesdocs & "\campagnes_zenbeno.accdb") Then
            File.Copy(Application.StartupPath & "\exemple_campagnes.accdb", AppPaths.mesdocs & "\campagnes_zenbeno.accdb")
        End If
        If Not File.Exists(AppPaths.mesdocs & "\pj.accdb") Then
            File.Copy(Application.StartupPath & "\pj.accdb", AppPaths.mesdocs & "\pj.accdb")
        End If
        If Not File.Exists(AppPaths.mesdocs & "\Schema.ini") Then
            File.Copy(Application.StartupPath & "\Schema.ini", AppPaths.mesdocs & "\Schema.ini")
        End If
    End Sub

    ''' <summary>
    ''' SaveSetting writes to the current user's VB program-settings area in the registry.
    ''' Form1_Load reads these keys back on the next start.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.WindowState = FormWindowState.Maximized Then
            SaveSetting("ZENBENO", "Options", "Maximized1", "1")
        Else
            SaveSetting("ZENBENO", "Options", "Maximized1", "0")
        End If

        ' CheckState is stored as its numeric value (0, 1 or 2), which Form1_Load turns back into
        ' a Boolean with CBool.
        SaveSetting("ZENBENO", "Options", "captemail", Me.chkemails.CheckState)
        SaveSetting("ZENBENO", "Options", "proximite", Me.chkprox.CheckState)
        SaveSetting("ZENBENO", "Options", "cumul", Me.chkcumul.CheckState)
        ' Without a licence, closing the form opens the vendor's contact page in the default
        ' browser.
        If Not AppState.licence Then
            Process.Start("https://www.vendor.example/contactez-nous.php?avis=1")
        End If

        ' End stops the whole process right away, so no other form or pending work survives
        ' closing this one.
        Me.Cursor = Cursors.Default
        End
    End Sub

    ''' <summary>
    ''' Strips inline JavaScript blocks from an HTML string. Each pass removes the text from an
    ''' opening tag up to, but not including, the next "&lt;/script&gt;", and the loop stops when no
    ''' opening tag remains or one has no closing tag.
    ''' </summary>
    Private Function TrimScript(ByVal htmlDocText As String) As String
        ' The match is on the lower-cased copy, so upper-case tags are found too, while Remove
        ' works on the original string at the same index.
        While htmlDocText.ToLower().IndexOf("<script type=""text/javascript"">") > -1
            Dim firstPos As Integer = htmlDocText.ToLower().IndexOf("<script type=""text/javascript"">")
            Dim secondPos As Integer = htmlDocText.ToLower().IndexOf("</script>", firstPos)
            If secondPos < 0 Then Exit While
            htmlDocText = htmlDocText.Remove(firstPos, secondPos - firstPos)
        End While
        Return htmlDocText
    End Function

    ''' <summary>
    ''' Startup sequence: settings, browser emulation fix, data folder and files, network check,
    ''' licence and version checks, then loading the first page. The variable u records the last
    ''' step reached, and the catch block reports it in the error report.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim u As Integer
        u = 1
        ' The delay between result pages defaults to 5 seconds when the registry has no value yet.
        NumDelai.Value = GetSetting("ZENBENO", "Options", "delai_entre_pages", 5)
        u = 2
        WebBrowserHelper.FixBrowserVersion()
        u = 3
        Console.WriteLine("démarrage zenbeno" & vbCrLf)
        u = 4
        btnrech.Enabled = False
        u = 5
        ' File.Exists is false for a folder, so CreateDirectory runs on every start; it does
        ' nothing when the folder already exists.
        If Not File.Exists(AppPaths.mesdocs) Then
            System.IO.Directory.CreateDirectory(System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\Zenbeno_data")
        End If
        u = 6
        verifdata()
        u = 7
        rotation = 0
        u = 8
        ' With no network the program ends at once, because everything else depends on the
        ' directory site.
        If Not My.Computer.Network.IsAvailable Then
            MsgBox("Pas de connexion internet détectée. Ca va pas être facile! Connectez-vous et relancez ZENBENO.", vbOKOnly, "ZENBENO vous informe...")
            u = 9
            End
            u = 10
        End If
        lblpatience.Visible = True

        u = 11
        AppPaths.controle()
        u = 12
        Try
            ' This value is replaced two lines later by the "captemail" key, which is the key
            ' FormClosing writes, so that one decides the checkbox.
            Me.chkemails.Checked = CBool(GetSetting("ZENBENO", "Options", "emails", 1))
            u = 13
            If GetSetting("ZENBENO", "Options", "Maximized1", "") = "1" Then
                Me.WindowState = FormWindowState.Maximized
            Else
                Me.WindowState = FormWindowState.Normal
            End If
            u = 14
            Me.chkemails.Checked = CBool(GetSetting("ZENBENO", "Options", "captemail", 1))
            u = 15
            Me.chkcumul.Checked = GetSetting("ZENBENO", "Options", "cumul", 0)
            u = 16
            chargedept()
            u = 17
            chargereg()
            u = 18
            ' "PJ" selects the Yellow Pages branches in verifsuiv, pagesuivante, verifresults and
            ' attente_table; any other value takes the White Pages branches.
            AppPaths.cible = "PJ"
            u = 19
            Browser.Navigate("https://www.pagesjaunes.fr")
            u = 20
            ' Gives the home page up to 8 seconds to finish loading before the licence and version
            ' checks run.
            functions.Delaycompleted(Browser, 8)
            u = 21
            If Not AppState.licence Then
                Me.btnconseils.Visible = True
                u = 22
                lblpatience.Text = "Utilisez la partie gauche pour vos recherches (jamais la page web)"
            Else
                lblpatience.Text = "Utilisez la partie gauche pour vos recherches (jamais la page web)"
                u = 23
            End If

            AppPaths.verver()

            u = 24
            versionlog = String.Format("{0}", My.Application.Info.Version.ToString)
            u = 25
            versionlog = Regex.Match(versionlog, "^[8-9][.][0-9][.]([0-9]{1,2})").ToString
            u = 26
            Dim tabversionlog As String() = Split(versionlog, ".")
            u = 27
            Console.WriteLine("versite: " & AppPaths.versite & vbCrLf)
            u = 28
            Console.WriteLine("versionlog: " & CStr(CInt(tabversionlog(0))) & "." & CStr(CInt(tabversionlog(1))) & "." & CStr(CInt(tabversionlog(2))) & vbCrLf)
            u = 29
            ' An empty site version skips the check; otherwise any difference, older or newer,
            ' opens the download page and ends the program.
            If AppPaths.versite.Length > 0 Then
                If versionlog <> AppPaths.versite Then
                    MsgBox("Version actuelle " & versionlog & vbCrLf & "Téléchargez la version " & AppPaths.versite & " sur notre site", vbSystemModal)
                    Process.Start("https://www.vendor.example/nos-solutions-pages-jaunes.php")
                    End
                End If
            End If
            u = 30
        Catch ex As Exception
            ' The message text is matched in French, so only a localised "ISAM driver not found"
            ' error gets this hint.
            If InStr(ex.Message, "Pilote ISAM introuvable") Then
                MsgBox("Apparement, il manque un pilote ODBC sur votre poste de travail")
            ElseIf Err.Number = 5 Then
                MsgBox("Base indisponible...Essayez plus tard")
                End
            Else
                Dim st As StackTrace
                st = New StackTrace(True)
                st = New StackTrace(ex, True)
                AppPaths.error_rapport(System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Number) & " ligne: " & CStr(u) & " stackline: " & st.GetFrame(0).GetFileLineNumber.ToString & " : " & ex.Message)
            End If
        Finally
            ' The search button is disabled at the start of Load and re-enabled here whether or
            ' not startup failed.
            btnrech.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Writes the column header row to collecte.txt (tab-separated) and collecte.csv
    ''' (semicolon-separated) in Windows-1252. In cumulative mode the files are opened for append
    ''' and keep earlier captures.
    ''' </summary>
    Private Sub insert_titre()
        Try
            Dim tw As New StreamWriter(AppPaths.mesdocs & "\collecte.txt", chkcumul.Checked, System.Text.Encoding.GetEncoding(1252))
            Dim tw2 As New StreamWriter(AppPaths.mesdocs & "\collecte.csv", chkcumul.Checked, System.Text.Encoding.GetEncoding(1252))
            Dim infofichier As System.IO.FileInfo = New System.IO.FileInfo(AppPaths.mesdocs & "\collecte.txt")
            Dim taille As Long = infofichier.Length
            ' Both headers depend only on the .txt size. When not cumulating, the writers have
            ' already truncated the files, so the size is 0 and a header is written; when
            ' cumulating, a header goes only into a still-empty file.
            If chkcumul.Checked = False Or taille = 0 Then
                tw.WriteLine("Nom" & vbTab & "adresse" & vbTab & "cp" & vbTab & "ville" & vbTab & "tel" & vbTab & "fax" & vbTab & "mobile" & vbTab & "mail" & vbTab & "siteweb" & vbTab & "activ" & vbTab & "comment" & vbTab & "ident" & vbTab)
                tw2.WriteLine("Nom" & ";" & "adresse" & ";" & "cp" & ";" & "ville" & ";" & "tel" & ";" & "fax" & ";" & "mobile" & ";" & "mail" & ";" & "siteweb" & ";" & "activ" & ";" & "comment" & ";" & "ident" + ";")
            End If
            tw.Close()
            tw2.Close()
        Catch ex As Exception
            If AppPaths.loquace Then Console.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Ends a capture run. It clears tabrub to a single element and calls razvar, waits up to
    ''' dblSecs for the browser to go idle, then reports completion and hands over to the bases
    ''' form.
    ''' </summary>
    Private Sub attente_table(dblSecs As Double)
        Dim Start As DateTime
        Dim Expiration As DateTime
        lblpatience.Visible = True
        lblpatience.Text = "Préparation des données...La capture va s'afficher"
        Try
            ReDim tabrub(0)
            razvar()
            Start = Now
            Start.AddSeconds(1.1574074074074073E-05)
            Start = Now
            Start = Start.AddSeconds(1.1574074074074073E-05)
            Expiration = Start.AddSeconds(dblSecs)
            ' DoEvents keeps the UI and the browser's message loop running during the wait, which
            ' lets IsBusy become false.
            While Now <= Expiration
                If Browser.IsBusy = False Then
                    Exit While
                End If
                Application.DoEvents()
            End While
        Catch ex As Exception
            Dim st As StackTrace
            st = New StackTrace(True)
            st = New StackTrace(ex, True)
            AppPaths.error_rapport(System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Number) & " ligne: " & CStr(Erl()) & " stackline: " & st.GetFrame(0).GetFileLineNumber.ToString & " : " & ex.Message)
        Finally
            lvdept.Enabled = True
            lvreg.Enabled = True
            lblpatience.Visible = True
            lblpatience.Text = "Capture terminée! Cliquez sur table des captures"
            ' Both the wording and the trial-version notice depend on which site was searched and
            ' on the licence flag.
            If AppPaths.cible = "PJ" Then
                If AppState.licence Then
                    MsgBox("capture Pages Jaunes terminée.", vbOKOnly, "Fin de la capture")
                Else
                    MsgBox("capture Pages Jaunes terminée (VERSION D'ESSAI: données cryptées et nombre de captures limitées)." & vbCrLf & vbCrLf & "La fenêtre de résultat va s'afficher...veuillez patienter", vbOKOnly, "Fin de la capture: version non activée")
                End If
            Else
                If AppState.licence Then
                    MsgBox("capture Pages Blanches terminée.", vbOKOnly, "Fin de la capture")
                Else
                    MsgBox("capture Pages Blances terminée (VERSION D'ESSAI: données cryptées et nombre de captures limitées)." & vbCrLf & vbCrLf & "La fenêtre de résultat va s'afficher...veuillez patienter", vbOKOnly, "Fin de la capture: version non activée")
                End If
            End If
            ' Minimizes this form so the bases form, shown next, comes to the front.
            Me.WindowState = FormWindowState.Minimized
            bases.Show()
            bases.BringToFront()
        End Try
    End Sub

    ''' <summary>
    ''' Scans the page links in order and stops at the first one whose text mentions either the
    ''' detailed search or the express search. It returns True only when the express-search link
    ''' comes first; no match leaves type at 0 and gives False.
    ''' </summary>
    Private Function detailleok()
        Dim i, type As Integer
        For i = 0 To Browser.Document.Links.Count - 1
            If InStr(Browser.Document.Links(i).InnerText, "détaillée") Then
                type = 0
                Exit For
            ElseIf InStr(Browser.Document.Links(i).InnerText, "echerche express") Then
                type = 1
                Exit For
            End If
        Next
        If type = 1 Then
            detailleok = True
        Else
            detailleok = False
        End If
    End Function

    ''' <summary>
    ''' Returns as soon as the browser is idle, or after dblSecs seconds at most. It pumps messages
    ''' while waiting so the page can keep loading.
    ''' </summary>
    Private Sub WB1busy(dblSecs As Double)   'temporisation pour attendre le chargement de la page
        Dim Start As DateTime
        Dim Expiration As DateTime
        Start = Now
        Start.AddSeconds(1.1574074074074073E-05)
        Start = Now
        Start = Start.AddSeconds(1.1574074074074073E-05)
        Expiration = Start.AddSeconds(dblSecs)
        While Now <= Expiration
            If Browser.IsBusy = True Then
                Application.DoEvents()
            Else
                Exit While
            End If
        End While
    End Sub

    ''' <summary>
    ''' Reads the total result count and the "Page n / m" counter from the results page to decide
    ''' whether another page follows. Any exception, such as a missing counter element, is
    ''' swallowed, and the previous paging values stay as they were.
    ''' </summary>
    Private Sub verifsuiv()  'verification de l'existence de pages de résultats suivantes
        Try
            If AppPaths.cible = "PJ" Then
                AppState.totalresults = Me.Browser.Document.GetElementById("SEL-nbresultat").InnerText.ToString
                Console.WriteLine(vbCrLf & "total: " & AppState.totalresults & vbCrLf)
                Dim pages As String = Me.Browser.Document.GetElementById("SEL-compteur").InnerText.ToString
                Dim parties() As String = Split(pages, "/")
                ' For a counter "Page 2 / 5", the split gives "Page 2 " and " 5", so pagencours =
                ' 2 and pagestotales = 5 through implicit conversion, and suiv becomes True.
                pagencours = Trim(Replace(parties(0), "Page", ""))
                pagestotales = Trim(parties(1))
                If AppPaths.loquace Then Console.WriteLine(pagencours & "/" & pagestotales & vbCrLf)
                ' A single-page Yellow Pages result is collected right here with collectedata3.
                If pagestotales = 1 Then
                    Console.WriteLine("une page")
                    collectedata3()
                    suiv = False
                    boxsuiv.Checked = False
                ElseIf pagencours = pagestotales Then
                    suiv = False
                    boxsuiv.Checked = False
                Else
                    suiv = True
                    boxsuiv.Checked = True
                End If
            Else
                AppState.totalresults = Me.Browser.Document.GetElementById("SEL-nbresultat").InnerText.ToString
                Console.WriteLine(AppState.totalresults & vbCrLf)
                Dim pages As String = Me.Browser.Document.GetElementById("SEL-compteur").InnerText.ToString
                Dim parties() As String = Split(pages, "/")
                pagencours = Trim(Replace(parties(0), "Page", ""))
                pagestotales = Trim(parties(1))
                Console.WriteLine(pagencours & "/" & pagestotales & vbCrLf)
                If pagencours = pagestotales Then
                    suiv = False
                    boxsuiv.Checked = False
                Else
                    suiv = True
                    boxsuiv.Checked = True
                End If
            End If
            If AppPaths.loquace Then Console.WriteLine("suiv detectee " & CStr(suiv) & vbCrLf)
            ' The stop request overrides the paging decision above and unchecks all departments,
            ' so no further department is searched.
            If arret Then
                Me.btnarret.Visible = False
                suiv = False
                boxsuiv.Checked = False
                For i = 0 To lvdept.Items.Count - 1
                    lvdept.Items(i).Checked = False
                Next
            End If
            updatevar()
        Catch ex As Exception
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Builds and loads the URL of the next results page, pagencours + 1. The Yellow Pages branch
    ''' applies only when the current URL path contains "chercher"; every other case goes to the
    ''' White Pages branch.
    ''' </summary>
    Private Sub pagesuivante()
        Dim code As String
        Try
            If (AppPaths.cible = "PJ" And InStr(Browser.Url.AbsolutePath, "chercher")) Then
                Dim i As Integer = pagencours + 1
                code = ""
                If AppPaths.loquace Then Console.WriteLine("suiv: " & deptencourstxt & vbCrLf)
                ' Derives the location code from the department text, e.g. "33" gives "D033",
                ' "971" gives "D971" and "75012" gives the fixed prefix followed by "012".
                If InStr(deptencourstxt, "750") Then
                    code = "A0750560" & Mid(deptencourstxt, 3, 3)
                ElseIf Mid(deptencourstxt, 1, 2) = "97" Then
                    code = "D" & Mid(deptencourstxt, 1, 3)
                ElseIf Mid(deptencourstxt, 1, 2) = "20" Then
                    code = "R94"
                ElseIf Mid(deptencourstxt, 1, 2) = "98" Then
                    code = "L00616200"
                Else
                    code = "D0" & deptencourstxt
                End If
                ' Free-text mode searches the txtrub text URL-encoded, spaces as "+". Category
                ' mode uses the first checked sub-category with its accents removed.
                If Not AppState.mode_rub Then
                    ' The first page is requested without a page parameter; later pages add the
                    ' interpreted query and the page number.
                    If i = 1 Then
                        lapage = "https://www.pagesjaunes.fr/annuaire/chercherlespros?quoiqui=" & System.Web.HttpUtility.UrlEncode(Me.txtrub.Text) & "&ou=" & deptencourstxt & "&idOu=" & code & "&proximite=" & Me.chkprox.CheckState & filtre & "&carte=0"
                        Browser.Navigate(lapage)
                    Else
                        lapage = "https://www.pagesjaunes.fr/annuaire/chercherlespros?quoiqui=" & System.Web.HttpUtility.UrlEncode(Me.txtrub.Text) & "&ou=" & deptencourstxt & "&idOu=" & code & "&proximite=" & Me.chkprox.CheckState & "&quoiQuiInterprete=" & System.Web.HttpUtility.UrlEncode(Me.txtrub.Text) & filtre & "&carte=0&page=" & i.ToString
                        Browser.Navigate(lapage)
                    End If
                Else
                    If i = 1 Then
                        lapage = "https://www.pagesjaunes.fr/annuaire/chercherlespros?quoiqui=" & SupprimerAccents(Me.sousrublist.CheckedItems.Item(0).Text.ToString) & "&ou=" & deptencourstxt & "&idOu=" & code & "&proximite=" & Me.chkprox.CheckState & filtre & "&carte=0"
                        If AppPaths.loquace Then Console.WriteLine("1ère page" & vbCrLf & lapage & vbCrLf)
                    Else
                        lapage = "https://www.pagesjaunes.fr/annuaire/chercherlespros?quoiqui=" & SupprimerAccents(Me.sousrublist.CheckedItems.Item(0).Text.ToString) & "&ou=" & deptencourstxt & "&idOu=" & code & "&proximite=" & Me.chkprox.CheckState & "&quoiQuiInterprete=" & SupprimerAccents(Me.sousrublist.CheckedItems.Item(0).Text.ToString) & "&page=" & Trim(i.ToString) & "&carte=0"
                        If AppPaths.loquace Then Console.WriteLine("pagesuivante rub " & lapage & vbCrLf)
                    End If
                    Browser.Navigate(lapage)
                End If
            Else
                Dim i As Integer = pagencours + 1
                lapage = ""
                ' With a name, the White Pages search sends it as the query, plus postcode and
                ' street as the place; without one, only the place is sent.
                If Trim(NameTextBox.Text).Length > 0 Then
                    lapage = "https://www.pagesjaunes.fr/pagesblanches/recherche?quoiqui=" & Replace(Trim(NameTextBox.Text), " ", "+") & "&ou=" & Replace(Trim(txtcp.Text) + " " & Trim(StreetTextBox.Text), " ", "+") & "&quoiQuiInterprete=" & Replace(Trim(NameTextBox.Text), " ", "+") & "&proximite=" & Me.chkprox.CheckState & "&page=" & Trim(i.ToString) & "&carte=0"
                    If AppPaths.loquace Then Console.WriteLine("pagesuivante blanche " & lapage & vbCrLf)
                Else
                    lapage = "https://www.pagesjaunes.fr/pagesblanches/recherche?ou=" & Replace(Trim(txtcp.Text) + " " & Trim(StreetTextBox.Text), " ", "+") & "&proximite=" & Me.chkprox.CheckState & "&page=" & Trim(i.ToString) & "&carte=0"
                    If AppPaths.loquace Then Console.WriteLine("pagesuivante blanche " & lapage & vbCrLf)
                End If
                Browser.Navigate(lapage)
                ' Waits up to 3 seconds for the White Pages page to load before returning.
                functions.Delaycompleted(Browser, 3)
            End If
        Catch ex As Exception
            ' Any failure, such as no checked sub-category in category mode, is shown to the user
            ' with advice to use the page's own next button.
            MsgBox(ex.Message & " problème enchainement de pages! Essayez de cliquer sur le bouton 'SUIVANT' de la page web")
        End Try
    End Sub

    ''' <summary>
    ''' Maps each accented Latin letter to its plain letter by its position in two strings of equal
    ''' length, e.g. "é" sits at position 34 of the accented string, and position 34 of the plain
    ''' string is "e".
    ''' </summary>
    Function SupprimerAccents(sChaine As String) As String

        Dim sTempoChaine As String = sChaine
        Dim curr As Long
        Dim pos As Long

        ' Mid$ replaces one character in place, so the length never changes and the loop bound
        ' stays valid.
        For curr = 1 To Len(sTempoChaine)
            pos = InStr("ÁÂÃÄÅÇÈÉÊËÌÍÎÏÑÒÓÔÕÖÙÚÛÜÝàáâãäåçèéêëìíîïñòóôõöùúûüýÿ", Mid(sTempoChaine, curr, 1))
            If pos > 0 Then
                'Remplacer par le caractère non accentué
                Mid$(sTempoChaine, curr, 1) = Mid("AAAAACEEEEIIIINOOOOOUUUUYaaaaaaceeeeiiiinooooouuuuyy", pos, 1)
            End If
        Next

        SupprimerAccents = sTempoChaine

    End Function

    ''' <summary>
    ''' Returns True when the page says the search found nothing or shows a technical problem. The
    ''' Or of two InStr results is nonzero when either text is present.
    ''' </summary>
    Private Function verifresults()
        Try
            If (InStr(1, Browser.Document.Body.InnerHtml, "introuvable") Or InStr(1, Browser.Document.Body.InnerHtml, "me technique")) <> 0 Then
                ' For Yellow Pages it records an empty result and resets pagespan1. For White
                ' Pages it only suggests trying the town name or the postcode instead.
                If AppPaths.cible = "PJ" Then
                    pasresultat = True
                    pagespan1 = 0
                    Return True
                Else
                    MsgBox("Essayez de mettre le nom de la ville au lieu du code postal." & vbCrLf & vbCrLf & "Sinon testez le code postal!")
                    Return True
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Returns True when any link points to the site's ambiguity-resolution page, meaning the place
    ''' entered matched several locations. The loop stops at the first such link, and a page with no
    ''' links gives False.
    ''' </summary>
    Private Function leve_ambig()
        Dim sorte As Boolean
        For i = 0 To Browser.Document.Links.Count - 1
            If InStr(Browser.Document.Links(i).OuterHtml, "pfLeverAmbiguite.jsf") Then
                sorte = True
                Exit For
            Else
                sorte = False
            End If
        Next
        Return sorte
    End Function

End Class
