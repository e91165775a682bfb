Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the result count from the element SEL-nbresultat and, when it is above zero, moves the
    ''' form into the LANCER phase: the button is relabelled, the hint text is shown, and both
    ''' location lists are locked. A text of "0" leaves the phase unchanged; non-numeric text makes
    ''' CInt throw, and that gets reported.
    ''' </summary>
    Private Sub verifvalidation()

        ' Breadcrumb written into the error report so the failing step can be located.
        Dim cas As Integer = 0
        Try

            If CInt(Browser.Document.GetElementById("SEL-nbresultat").InnerText) > 0 Then
                cas = 1

                cas = 2
                btvalider = True
                bttrouver = False
                Me.btnrech.Text = "LANCER"
                demarrage = False
                lblpatience.Visible = True
                lblpatience.Text = "Cliquez sur le bouton LANCER (Panneau de controle gauche)..."
                If licence = False Then

                    cas = 3
                    cas = 4
                End If
                ' Locking the lists keeps the checked departments that the LANCER click will read
                ' the same as when the count was checked.
                lvdept.Enabled = False
                lvreg.Enabled = False
            End If
            ' Also runs when the count is zero, so a btvalider left True from an earlier call
            ' still clears bttrouver.
            If btvalider = True Then bttrouver = False
            cas = 8
            updatevar()


        Catch ex As Exception
            Browser.Visible = True
            ' VB error 91 is the null-object error raised when GetElementById finds no such
            ' element, for example before results have loaded. It is skipped silently, but the
            ' browser is still made visible.
            If Err.Number <> 91 Then
                Dim st As New StackTrace(True)
                st = New StackTrace(ex, True)
                AppPaths.error_rapport(System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number & " ligne: " & cas & " : " & ex.Message)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Entry point for both phases. It validates the input, resets the capture counter, shows the
    ''' stop button and calls trouver, which decides from the button caption whether this is the
    ''' find or the launch step.
    ''' </summary>
    Public Sub btnrech_Click(sender As Object, e As EventArgs) Handles btnrech.Click
        Try
            If AppPaths.proc_inverse Then Call close_inverse()
            ' Lets pending window messages run before the search begins.
            Application.DoEvents()
            If mode_rub = True Then Call nettoie_rub()
            arret = False
            AppPaths.cible = "PJ"
            btnconseils.Visible = False
            If Not mode_rub Then
                ' Keywords shorter than 2 characters are refused; "a" stops here, "ab" passes.
                If txtrub.TextLength < 2 Then
                    MsgBox("entrez un mot-clé")
                    Return
                End If
                ' A checked region alone passes this check, but trouver only does anything when
                ' lvdept has checked items.
                If lvreg.CheckedItems.Count = 0 And lvdept.CheckedItems.Count = 0 Then
                    Me.lblpatience.Visible = False
                    Me.lblpatience.Text = ""
                    MsgBox("Sélectionnez une région/départements")
                    Exit Sub
                End If

                Me.lblpatience.Visible = True
                Me.lblpatience.Text = "Patientez..."
                nbcapt = 0
                tbcompte.Text = nbcapt.ToString
                arret = False
                btnarret.Visible = True
                ' In keyword mode the title row is inserted only when demarrage is False; rubric
                ' mode always inserts it.
                If Not demarrage Then insert_titre()
                Call trouver()
            Else
                If sousrublist.CheckedItems.Count = 0 Then
                    Me.lblpatience.Visible = False
                    Me.lblpatience.Text = ""
                    MsgBox("Sélectionnez au moins une rubrique")
                    Exit Sub
                End If
                If lvreg.CheckedItems.Count = 0 And lvdept.CheckedItems.Count = 0 Then
                    Me.lblpatience.Visible = False
                    Me.lblpatience.Text = ""
                    MsgBox("Sélectionnez une région/départements")
                    Exit Sub
                End If
                nbcapt = 0
                tbcompte.Text = nbcapt.ToString
                ' Restarts the rubric cursor that remplissage uses for its CheckedItems index.
                current_chk_rub = 0
                arret = False
                btnarret.Visible = True
                insert_titre()
                Call trouver()
            End If
        Catch ex As Exception
            Dim st As New StackTrace(True)
            st = New StackTrace(ex, True)
            AppPaths.error_rapport(System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number & " ligne: " & Erl() & " stackline: " & st.GetFrame(0).GetFileLineNumber().ToString & " : " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Checks every rubric whose text contains the txtrub2 text, scrolls the list back to its first
    ''' item and calls fini. Matches already checked stay checked.
    ''' </summary>
    Private Sub recherchemot()
        If txtrub2.TextLength < 2 Then MsgBox("entrez un mot clé!") : Exit Sub
        lblpatience.Text = "Patientez..."
        trouveok = False
        For c = 0 To sousrublist.Items.Count - 1
            ' InStr gives the 1-based match position or 0, and a non-zero value counts as True;
            ' "Plomb" in "Plombier" gives 1, so the item is checked.
            If InStr(sousrublist.Items(c).Text, txtrub2.Text) Then sousrublist.Items(c).Checked = True
        Next
        sousrublist.TopItem = sousrublist.Items(0)
        fini()
    End Sub
    ''' <summary>
    ''' If the page has no INPUT elements at all, the loop body never runs and loaded keeps its
    ''' previous value.
    ''' </summary>
    Private Sub pagedata()
        Dim e As HtmlElement
        For Each e In Browser.Document.GetElementsByTagName("INPUT")
            If InStr(1, e.GetAttribute("type"), "checkbox") Then
                loaded = True
                Exit For
            Else
                loaded = False
            End If

        Next
        updatevar()
    End Sub
    ''' <summary>
    ''' Under "TROUVER" it selects the first checked department and either submits the site form
    ''' (keyword mode) or navigates a rubric URL. Under any other caption it builds the result URL,
    ''' reads the current page counter and starts paging through verifsuiv.
    ''' </summary>
    Private Sub trouver()
        Dim c As Integer
        Dim cas As Integer = 0
        Try

            cas = 11
            If btnrech.Text = "TROUVER" Then
                ' Departments are taken in list order; the first checked one becomes current.
                For c = 0 To lvdept.Items.Count - 1
                    cas = 8
                    If lvdept.Items(c).Checked = True Then
                        cas = 9
                        deptencours = lvdept.Items(c).Index + 1

                        cas = 10
                        deptencourstxt = lvdept.Items(c).Text

                        If AppPaths.loquace Then Console.WriteLine("deptencourstxt :" & deptencourstxt & ControlChars.CrLf)
                        Exit For
                    End If
                Next

                AppPaths.suspend = False
                cas = 12
                chksuspend.Checked = AppPaths.suspend
                cas = 13
                ' Keyword mode works through the site's own form: clear the rubric list, fill the
                ' fields, submit, wait 8 seconds, then read the result count.
                If Not mode_rub Then
                    cas = 14
                    demarrage = False
                    updatevar()
                    cas = 15

                    sousrublist.Items.Clear()


                    cas = 16
                    If Me.lvdept.CheckedItems.Count > 0 Then
                        cas = 17
                        bttrouver = True
                        updatevar()
                        cas = 18
                        remplissage()
                        cas = 1
                        ' Submits the page's first form, which only carries the values remplissage
                        ' has just set.
                        Me.Browser.Document.Forms(0).InvokeMember("submit")
                        cas = 19
                        Delay(8, "trouver 925")
                        cas = 20
                        verifvalidation()
                        updatevar()
                    End If
                Else
                    cas = 21
                    ' A rubric run starts here, without the LANCER step that clears the end flag.
                    AppPaths.msgfin_affiche = False
                    demarrage = True
                    cas = 22
                    Browser.Visible = True
                    cas = 23
                    updatevar()
                    cas = 24
                    If Me.lvdept.CheckedItems.Count > 0 Then

                        cas = 25
                        bttrouver = True
                        cas = 26
                        updatevar()
                        cas = 27
                        Dim deptIDou As String = ""


                        ' The idOu value comes from the department text. "75001" contains "750",
                        ' so Mid(...,3,3) gives "001" and the result is "A0750560001". "971" gives
                        ' "D971", text starting "20" gives "R94", text starting "98" gives
                        ' "L00616200", and "13" gives "D013". The order of the tests decides which
                        ' rule wins.
                        If InStr(Me.deptencourstxt, "750") Then
                            deptIDou = "A0750560" & Mid(deptencourstxt, 3, 3)
                        ElseIf InStr(deptencourstxt, "97") Then
                            deptIDou = "D" & Mid(deptencourstxt, 1, 3)
                        ElseIf Mid(deptencourstxt, 1, 2) = "20" Then
                            deptIDou = "R94"
                        ElseIf Mid(deptencourstxt, 1, 2) = "98" Then
                            deptIDou = "L00616200"
                        Else
                            deptIDou = "D0" & Me.deptencourstxt
                        End If


                        ' Spaces become '+' and accents are stripped, and the same rubric text
                        ' fills both quoiqui and quoiQuiInterprete. proximite is the checkbox
                        ' state as an integer: 0 when unchecked, 1 when checked.
                        lapage = "https://www.pagesjaunes.fr/annuaire/chercherlespros?quoiqui=" & SupprimerAccents(Replace(sousrublist.CheckedItems(0).Text, " ", "+")) & "&ou=" & deptencourstxt & "&idOu=" & deptIDou & "&proximite=" & CInt(Me.chkprox.CheckState) & "&quoiQuiInterprete=" & SupprimerAccents(Replace(sousrublist.CheckedItems(0).Text, " ", "+")) & "&carte=0"
                        Browser.Navigate(lapage)
                        Me.lblpatience.Visible = True
                        Me.lblpatience.Text = "Capture en cours...Ne cliquez pas sur la page web"
                        updatevar()

                    End If
                End If
            Else

                ' Launch phase: clears the message and detection flags, stops Timer2 and re-runs
                ' verifvalidation. The caption goes back to "TROUVER", so the next click repeats
                ' the find step.
                AppPaths.msgfin_affiche = False
                AppPaths.detection_robot = False
                cas = 30
                Timer2.Enabled = False
                Timer2.Stop()
                cas = 31
                verifvalidation()
                lblpatience.Visible = True
                lblpatience.Text = "Capture en cours...Ne cliquez pas sur la page web...Vous pouvez réduire la fenêtre"
                Me.btnrech.Text = "TROUVER"
                AppPaths.suspend = False
                chksuspend.Checked = AppPaths.suspend
                rubcomplete = True
                demarrage = True
                cas = 32
                Browser.Visible = True
                updatevar()
                If Not mode_rub Then
                    If lvdept.CheckedItems.Count > 0 Then

                        Dim departIDou As String = ""
                        lapage = ""
                        If AppPaths.loquace Then Console.WriteLine("trouver " & deptencourstxt & ControlChars.CrLf)
                        If InStr(deptencourstxt, "750") Then
                            departIDou = "A0750560" & Mid(deptencourstxt, 3, 3)
                        ElseIf Mid(deptencourstxt, 1, 2) = "20" Then
                            departIDou = "R94"
                        ElseIf InStr(deptencourstxt, "97") Then
                            departIDou = "D" & Mid(deptencourstxt, 1, 3)
                        ElseIf Mid(deptencourstxt, 1, 2) = "98" Then
                            departIDou = "L00616200"
                        Else
                            departIDou = "D0" & Me.deptencourstxt

                        End If
                        ' No filter is added when there are no rubrics, none are checked, or all
                        ' are checked. Otherwise each tabrub entry adds one repeated
                        ' filtres[RUBRIQUES][] parameter (brackets URL-encoded as %5B/%5D); two
                        ' entries give two parameters.
                        If sousrublist.Items.Count = 0 Or sousrublist.CheckedItems.Count = 0 Or sousrublist.CheckedItems.Count = sousrublist.Items.Count Then
                            filtre = ""
                        Else
                            filtre = ""
                            For c = 0 To UBound(tabrub)

                                filtre += "&filtres%5BRUBRIQUES%5D%5B%5D=" & tabrub(c).ToString
                            Next
                        End If
                        ' The two URLs differ only in filtre. The keyword is not passed through
                        ' SupprimerAccents here, unlike the rubric-mode URLs.
                        If filtre.Length > 0 Then
                            lapage = "https://www.pagesjaunes.fr/annuaire/chercherlespros?quoiqui=" & System.Web.HttpUtility.UrlEncode(Me.txtrub.Text) & "&ou=" & Me.deptencourstxt & "&idOu=" & departIDou & "&proximite=" & CInt(Me.chkprox.CheckState) & "&quoiQuiInterprete=" & System.Web.HttpUtility.UrlEncode(Me.txtrub.Text) & filtre & "&carte=0"
                        Else
                            lapage = "https://www.pagesjaunes.fr/annuaire/chercherlespros?quoiqui=" & System.Web.HttpUtility.UrlEncode(Me.txtrub.Text) & "&ou=" & Me.deptencourstxt & "&idOu=" & departIDou & "&proximite=" & CInt(Me.chkprox.CheckState) & "&quoiQuiInterprete=" & System.Web.HttpUtility.UrlEncode(Me.txtrub.Text) & "&carte=0"
                        End If

                        If AppPaths.loquace Then Console.WriteLine("lapage " & lapage)
                        ' The counter is read from the page still displayed, before navigating.
                        ' "Page 3 / 12" splits on "/" into "Page 3 " and " 12", giving 3 and 12.
                        ' If the element is missing, error 91 ends the method before Navigate.
                        Dim pages As String = Browser.Document.GetElementById("SEL-compteur").InnerText.ToString
                        Dim ar() As String = Split(pages, "/")
                        pagencours = CInt(Trim(Replace(ar(0), "Page", "")))
                        pagestotales = CInt(Trim(ar(1)))
                        Browser.Navigate(lapage)
                        verifsuiv()
                    End If
                End If
            End If
        Catch ex As Exception
            If Err.Number <> 91 Then AppPaths.error_rapport(System.Reflection.MethodBase.GetCurrentMethod().Name, (Err.Number & " ligne: " & cas.ToString & ex.Message))
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Writes search terms into the site's form fields. If a single combined field exists, keyword
    ''' and department go into it together; otherwise the what (quoiqui) and where (ou) fields are
    ''' set separately. Any exception is swallowed, so a missing field just leaves the rest
    ''' unfilled.
    ''' </summary>
    Private Sub remplissage()
        Dim cas As Integer = 0
        Try
            If Not mode_rub Then
                cas = 1
                If Not Browser.Document.GetElementById("pj_search_monochamp") Is Nothing Then
                    If txtrub.TextLength > 1 And Me.deptencourstxt.Length > 1 Then
                        ' Example: keyword "plombier" with department "13" gives "plombier 13".
                        Browser.Document.GetElementById("pj_search_monochamp").SetAttribute("value", txtrub.Text & " " & Me.deptencourstxt)
                    Else
                        Browser.Document.GetElementById("pj_search_monochamp").SetAttribute("placeholder", "")
                        Browser.Document.GetElementById("pj_search_monochamp").SetAttribute("value", "")
                    End If

                Else
                    If txtrub.TextLength > 1 Then
                        Browser.Document.GetElementById("quoiqui").SetAttribute("value", txtrub.Text)
                    Else
                        Browser.Document.GetElementById("quoiqui").SetAttribute("placeholder", "")
                        Browser.Document.GetElementById("quoiqui").SetAttribute("value", " ")
                    End If
                    cas = 2
                    ' Clearing the class attribute strips whatever styling the site put on the
                    ' field.
                    Browser.Document.GetElementById("ou").SetAttribute("classname", "")
                    cas = 3

                    If Me.deptencourstxt.Length > 1 Then
                        cas = 4
                        ' A postcode of 2 or more characters takes priority over the department,
                        ' and the street is only used with a postcode: "12 rue X" with "75001"
                        ' gives "12 rue X, 75001".
                        If txtcp.TextLength > 1 Then
                            cas = 5
                            If StreetTextBox.TextLength > 1 Then
                                cas = 6
                                Browser.Document.GetElementById("ou").SetAttribute("value", StreetTextBox.Text & ", " & txtcp.Text)
                            Else
                                cas = 7
                                Browser.Document.GetElementById("ou").SetAttribute("value", txtcp.Text)
                            End If

                        Else
                            cas = 8
                            Browser.Document.GetElementById("ou").SetAttribute("value", Me.deptencourstxt)
                        End If
                    Else
                        cas = 9
                        Browser.Document.GetElementById("ou").SetAttribute("placeholder", "")
                        Browser.Document.GetElementById("ou").SetAttribute("value", " ")
                    End If

                End If
            Else
                cas = 10
                Browser.Document.GetElementById("quoiqui").SetAttribute("classname", "")
                cas = 11
                ' The rubric text is only written when the list's first item is checked; otherwise
                ' the what field gets a single space.
                If sousrublist.Items(0).Checked = True Then
                    cas = 12
                    Browser.Document.GetElementById("quoiqui").SetAttribute("placeholder", "")
                    Browser.Document.GetElementById("quoiqui").SetAttribute("value", sousrublist.CheckedItems(current_chk_rub - 1).Text)
                Else
                    cas = 13
                    Browser.Document.GetElementById("quoiqui").SetAttribute("placeholder", "")
                    Browser.Document.GetElementById("quoiqui").SetAttribute("value", " ")
                End If
                cas = 14
                Browser.Document.GetElementById("ou").SetAttribute("classname", "")
                cas = 15

                If Me.deptencourstxt.Length > 1 Then
                    cas = 16
                    If txtcp.TextLength > 1 Then
                        cas = 17
                        If StreetTextBox.TextLength > 1 Then
                            cas = 18
                            Browser.Document.GetElementById("ou").SetAttribute("value", StreetTextBox.Text & ", " & txtcp.Text)
                        Else
                            cas = 19
                            Browser.Document.GetElementById("ou").SetAttribute("value", txtcp.Text)
                        End If

                    Else
                        cas = 20
                        Browser.Document.GetElementById("ou").SetAttribute("value", Me.deptencourstxt)
                    End If
                Else
                    cas = 21
                    Browser.Document.GetElementById("ou").SetAttribute("placeholder", "")
                    Browser.Document.GetElementById("ou").SetAttribute("value", " ")
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Moves on to the next unit of work once the current one is finished, after restarting the
    ''' page count.
    ''' </summary>
    Private Sub rubsuivante()
        pagespan1 = 0 'utilisé lorsque rub suivante pour repartir à 0 la cpt de page
        If rubcomplete = True Then trouver2() Else trouver()

    End Sub

    ''' <summary>
    ''' In rubric mode it unchecks the rubric just processed (always CheckedItems(0)). Otherwise it
    ''' clears dico, unchecks the current department and makes the next checked one current. It then
    ''' navigates the next URL, or, when no rubric is checked, refills the form and resumes paging
    ''' through verifsuiv.
    ''' </summary>
    Private Sub trouver2()
        If AppPaths.loquace Then Console.WriteLine("trouver2" & ControlChars.CrLf)
        If mode_rub And sousrublist.CheckedItems.Count > 0 Then
            sousrublist.CheckedItems(0).Checked = False 'déselection de la sous-sous rub couramment traitée

        Else
            dico.Clear()
            ' deptencours is 1-based, so the item index is one less.
            lvdept.Items(deptencours - 1).Checked = False
            For c = 0 To lvdept.Items.Count - 1
                If lvdept.Items(c).Checked = True Then

                    deptencours = lvdept.Items(c).Index + 1
                    deptencourstxt = lvdept.Items(c).Text
                    If AppPaths.loquace Then Console.WriteLine("trouver2 " & deptencourstxt & ControlChars.CrLf)
                    pagencours = 0
                    Exit For

                End If
            Next
        End If

        If sousrublist.CheckedItems.Count > 0 Then
            If AppPaths.loquace Then Console.WriteLine("sous rubriques" & ControlChars.CrLf)
            updatevar()
            If Not mode_rub Then
                pagencours = 0

                Dim deptIDou As String = ""
                If AppPaths.loquace Then Console.WriteLine("trouver2 encours " & Me.deptencourstxt & ControlChars.CrLf)


                If InStr(Me.deptencourstxt, "750") Then
                    deptIDou = "A0750560" & Mid(Me.deptencourstxt, 3, 3)
                ElseIf InStr(Me.deptencourstxt, "97") Then
                    deptIDou = "D" & Mid(Me.deptencourstxt, 1, 3)
                ElseIf Mid(deptencourstxt, 1, 2) = "20" Then
                    deptIDou = "R94"
                ElseIf Mid(deptencourstxt, 1, 2) = "98" Then
                    deptIDou = "L00616200"
                Else
                    deptIDou = "D0" & Me.deptencourstxt
                End If
                If AppPaths.loquace Then Console.WriteLine("deptIDou" & deptIDou & ControlChars.CrLf)
                lapage = ""
                ' When no department is left, the loop above found nothing, so deptencourstxt
                ' still names the department just unchecked; arret is set, and this last URL is
                ' built without filtre.
                If lvdept.CheckedItems.Count = 0 Then
                    arret = True
                    lapage = "https://www.pagesjaunes.fr/annuaire/chercherlespros?quoiqui=" & System.Web.HttpUtility.UrlEncode(Me.txtrub.Text) & "&ou=" & Me.deptencourstxt & "&idOu=" & deptIDou & "&proximite=" & CInt(Me.chkprox.CheckState) & "&quoiQuiInterprete=" & System.Web.HttpUtility.UrlEncode(Me.txtrub.Text) & "&carte=0"


                Else
                    lapage = "https://www.pagesjaunes.fr/annuaire/chercherlespros?quoiqui=" & System.Web.HttpUtility.UrlEncode(Me.txtrub.Text) & "&ou=" & Me.deptencourstxt & "&idOu=" & deptIDou & "&proximite=" & CInt(Me.chkprox.CheckState) & "&quoiQuiInterprete=" & System.Web.HttpUtility.UrlEncode(Me.txtrub.Text) & filtre & "&carte=0"

                End If
                If AppPaths.loquace Then Console.WriteLine("trouver2 " & lapage & ControlChars.CrLf)
                Browser.Navigate(lapage)
                ' Lets the navigation start processing before control returns.
                Application.DoEvents()
            Else
                pagencours = 0
                Dim deptIDou As String = ""
                If InStr(Me.deptencourstxt, "750") Then
                    deptIDou = "A0750560" & Mid(Me.deptencourstxt, 3, 3)
                ElseIf InStr(Me.deptencourstxt, "97") Then
                    deptIDou = "D" & Mid(Me.deptencourstxt, 1, 3)
                ElseIf Mid(deptencourstxt, 1, 2) = "20" Then
                    deptIDou = "R94"
                ElseIf Mid(deptencourstxt, 1, 2) = "98" Then
                    deptIDou = "L00616200"
                Else
                    deptIDou = "D0" & Me.deptencourstxt
                End If
                ' In rubric mode the department stays the same and the next checked rubric is
                ' searched; departments only advance outside rubric mode.
                lapage = "https://www.pagesjaunes.fr/annuaire/chercherlespros?quoiqui=" & SupprimerAccents(Replace(sousrublist.CheckedItems(0).Text, " ", "+")) & "&ou=" & deptencourstxt & "&idOu=" & deptIDou & "&proximite=" & CInt(Me.chkprox.CheckState) & "&quoiQuiInterprete=" & SupprimerAccents(Replace(sousrublist.CheckedItems(0).Text, " ", "+")) & "&carte=0"
                Browser.Navigate(lapage)
                Application.DoEvents()
            End If
        Else
            If lvdept.CheckedItems.Count > 0 Then
                Browser.Visible = True
                remplissage()
                verifsuiv()
                demarrage = True
                updatevar()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Polls the page for up to dblSecs seconds and returns as soon as any input's id contains
    ''' "item-". The 1/86400-second offset adds only about 12 microseconds to the deadline.
    ''' </summary>
    Private Sub detect_sousrub(dblSecs As Double)
        Dim StartTime As Date
        Dim stoptime As Date
        StartTime = Now
        StartTime.AddSeconds(1 / 86400)
        StartTime = Now
        StartTime = StartTime.AddSeconds(1 / 86400)
        stoptime = StartTime.AddSeconds(dblSecs)
        Try
            While Now <= stoptime
                For c = 0 To Browser.Document.GetElementsByTagName("input").Count - 1
                    If InStr(Browser.Document.GetElementsByTagName("input")(c).Id, "item-") Then
                        If AppPaths.loquace Then Console.WriteLine("rubriques trouvées " & ControlChars.CrLf)
                        Exit Sub
                    End If
                Next

            End While
            ' Reached only after the deadline passes with no match; it waits one more second.
            Delay(1, "detect_sousrub")
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Same polling as detect_sousrub, but it also shows a countdown in tempo. TimeSpan.Seconds
    ''' runs 0–59, so a 90-second wait would display 29 at the start. If no "item-" input appears in
    ''' time and departments remain checked, the current department is unchecked and rubsuivante
    ''' moves on.
    ''' </summary>
    Private Sub Delayrub(dblSecs As Double)
        Dim StartTime As Date
        Dim stoptime As Date
        ' New Integer starts at 0; it is only ever raised to 1 because the scan exits at the first
        ' match.
        Dim found As New Integer
        StartTime = Now
        StartTime.AddSeconds(1 / 86400)
        StartTime = Now
        StartTime = StartTime.AddSeconds(1 / 86400)
        stoptime = StartTime.AddSeconds(dblSecs)
        While Now <= stoptime
            tempo.Text = "DelayRub: " & (stoptime - Now).Seconds.ToString()


            For c = 0 To Browser.Document.GetElementsByTagName("input").Count - 1
                If InStr(Browser.Document.GetElementsByTagName("input")(c).Id, "item-") Then
                    found += 1
                    Exit For
                End If
            Next
            If found > 0 Then Exit While
        End While
        If found = 0 And lvdept.CheckedItems.Count > 0 Then
            lvdept.Items(deptencours - 1).Checked = False
            rubsuivante()
        Else
        End If

    End Sub

End Class
