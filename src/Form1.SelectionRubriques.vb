Imports System.Text.RegularExpressions

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "selection rubriques d'activitées et Validation"
    ''' <summary>
    ''' Reads the page currently loaded in Browser, so it must run once the document has finished
    ''' loading.
    ''' </summary>
    Private Sub selectrubandvalid()
        If demarrage = False Then
            detect_sousrub(15)
        Else
            Return
        End If

        lecompte = 0

        Dim i, j As Integer
        ' The anchors are collected before any click, so the next-page and submit links can be
        ' searched for later.
        Dim collectionAncre = Me.Browser.Document.GetElementsByTagName("A") 'recensement des balises 'A'
        Dim subrub, subrubtxt As String : subrub = ""

        ' Without mode_rub, ids are read from label titles. With mode_rub, the matching inputs are
        ' ticked directly.
        If Not AppState.mode_rub Then
            'recherche le label de la rubrique et récuperation de son id
            ReDim tabrub(sousrublist.CheckedItems.Count - 1)
            For i = 0 To sousrublist.CheckedItems.Count - 1
                For Each elt As HtmlElement In Me.Browser.Document.Body.GetElementsByTagName("label")
                    ' The spaces around checkbox make it match only as a whole word inside a
                    ' longer class list.
                    If InStr(elt.GetAttribute("classname").ToString, " checkbox ") Then  'récupération du numéro de rubrique reseigné dans une balise label
                        ' Both sides are trimmed, so stray whitespace does not prevent a match.
                        If Trim(elt.GetAttribute("title").ToString) = Trim(sousrublist.CheckedItems(i).Text) Then
                            If AppPaths.loquace = True Then Console.WriteLine("title " & i & " :" & elt.GetAttribute("title") & vbCrLf)
                            lecompte += 1
                            ' For example, a label containing item-activites-rubriques-1234567
                            ' gives the id 1234567 after the last dash. With no match, subrub is
                            ' empty and the entry becomes empty too.
                            subrub = System.Text.RegularExpressions.Regex.Match(elt.OuterHtml, "item-activites-rubriques-([0-9]{6,10})").ToString
                            tabrub(i) = Mid(subrub, InStrRev(subrub, "-") + 1)    'récupération de l'id 
                            If AppPaths.loquace = True Then Console.WriteLine("tabrub " & i & " :" & tabrub(i) & vbCrLf)
                        End If
                    End If
                Next
            Next
        Else                                                        'acival normal cible premiere sous rubrique pour chaque rubrique trouvée

            For j = 0 To sousrublist.CheckedItems.Count - 1
                ' The input collection is fetched again for every pass and every index.
                For i = 0 To Me.Browser.Document.GetElementsByTagName("input").Count - 1

                    If InStr(Me.Browser.Document.GetElementsByTagName("input")(i).Name, "rubriquesChoisiesAmbiguite") Then
                        ' A value such as 123##Bakery## yields subrub 123 and, once the # signs
                        ' are removed, subrubtxt Bakery.
                        subrub = Regex.Match(Me.Browser.Document.GetElementsByTagName("input")(i).GetAttribute("value"), "([0-9]{1,})+(##)").ToString
                        subrub = Replace(subrub, "##", "")
                        subrubtxt = Regex.Match(Me.Browser.Document.GetElementsByTagName("input")(i).GetAttribute("value"), "##(.*?)##").ToString
                        subrubtxt = Replace(subrubtxt, "#", "")

                        ' The comparison is exact and untrimmed, unlike in label mode.
                        If subrubtxt = (sousrublist.CheckedItems(j).Text) Then
                            lecompte += 1
                            ' Exit For stops at the first matching input, so each checked category
                            ' ticks at most one box.
                            Me.Browser.Document.GetElementsByTagName("INPUT").Item(i).SetAttribute("checked", "-1")

                            'soit on arrete ici pour cette rubrique soit on continue pour cocher si possible toutes les rubriques
                            Exit For
                        End If
                    End If
                Next
            Next
        End If

        If AppPaths.loquace = True Then Console.WriteLine("lecompte:" & lecompte & vbCrLf)
        ' No checked category was found here, so the code moves to the next page.
        If lecompte = 0 Then
            If Not AppState.mode_rub Then
                For i = 0 To Me.lvdept.Items.Count - 1
                    If lvdept.Items.Item(i).Checked = True Then
                        ' Index + 1 is the one-based position of the first checked department.
                        deptencours = lvdept.Items(i).Index + 1 ' dept en cours +1
                        deptencourstxt = lvdept.Items(i).Text
                        Exit For
                    End If
                Next
            End If
            ' If no pagination-next link exists, the loop ends and the method returns having done
            ' nothing.
            For Each elt As HtmlElement In collectionAncre
                If (elt.Id = "pagination-next") Then  ' on clique sur le bon element de pagination
                    elt.InvokeMember("click")    'on clique
                    Exit Sub
                End If
            Next
            'fin de rubrique et pas de suivante
        Else
            ' Label mode only calls Delayrub here and clicks nothing itself.
            If Not AppState.mode_rub Then
                Delayrub(2)
            Else
                For Each elt As HtmlElement In collectionAncre
                    ' The first anchor whose class contains validerQuoi is clicked, and the search
                    ' stops there.
                    If InStr(1, elt.GetAttribute("classname").ToString, "validerQuoi") <> 0 Then  ' txt affichés 'Enregistrer' et 'Enregistrer et faire une autre saisie'
                        elt.InvokeMember("click")
                        ' Unchecking the first checked category after submitting makes the next
                        ' run start from the following one.
                        If sousrublist.CheckedItems.Count > 0 And AppState.mode_rub Then
                            sousrublist.CheckedItems(0).Checked = False
                        End If
                        Exit Sub
                    End If
                Next
            End If
        End If
    End Sub

#End Region
End Class
