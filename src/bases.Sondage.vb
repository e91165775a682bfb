Imports System.Data.OleDb
Imports System.IO
Imports System.Data.Odbc
Imports System.Text.RegularExpressions

Partial Public Class bases
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With the contact tab showing and rows loaded, the user must confirm closing, since
    ''' unexported emails are lost. Answering No sets e.Cancel, but the trial-version deletions and
    ''' the Finally step still run. Any exception is swallowed, so the first failing Kill ends the
    ''' remaining deletions.
    ''' </summary>
    Private Sub bases_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        Try
            If TabControl1.SelectedIndex = 0 And ContactGrid.RowCount > 0 Then
                Dim rep = MsgBox("Si vous avez effectué un enrichissement de cette table (collecte de nouveaux emails), ceux-ci seront perdus si vous ne les avez pas exportés (Boutons verts)!" & vbCrLf & vbCrLf & "Voulez-vous vraiment fermer cette fenêtre?", vbYesNo)
                If rep = vbYes Then
                    If (WindowState = FormWindowState.Maximized) Then
                        SaveSetting("ZENBENO", "Options", "Maximized2", "1")
                    Else
                        SaveSetting("ZENBENO", "Options", "Maximized2", "0")
                    End If

                    ' Restores the main form to the maximized or normal state it saved under
                    ' Maximized1; any other stored value leaves it unchanged.
                    Dim etatForm1 = GetSetting("ZENBENO", "Options", "Maximized1", "")

                    Select Case etatForm1

                        Case "1"
                            Form1.WindowState = FormWindowState.Maximized
                        Case "0"
                            Form1.WindowState = FormWindowState.Normal
                    End Select
                Else
                    e.Cancel = True

                End If
            Else
                If (WindowState = FormWindowState.Maximized) Then
                    SaveSetting("ZENBENO", "Options", "Maximized2", "1")
                Else
                    SaveSetting("ZENBENO", "Options", "Maximized2", "0")
                End If


                Dim etatForm1 = GetSetting("ZENBENO", "Options", "Maximized1", "")

                Select Case etatForm1

                    Case "1"
                        Form1.WindowState = FormWindowState.Maximized
                    Case "0"
                        Form1.WindowState = FormWindowState.Normal
                End Select

            End If

            If Not (AppState.licence) Then
                Kill(AppPaths.mesdocs & "\collecte.txt")
                Kill(AppPaths.mesdocs & "\collecte.csv")
                Kill(AppPaths.mesdocs & "\sauve.txt")
            End If


        Catch ex As Exception

        Finally

            If AppPaths.proc_inverse Then functions.relance_inverse()

        End Try
    End Sub
    ''' <summary>
    ''' Releases a COM reference and then forces a garbage collection, even when the release throws.
    ''' </summary>
    Private Sub releaseObject(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing

        Finally

            System.GC.Collect()

        End Try
    End Sub
    ''' <summary>
    ''' Adds one campaign/email row to the local Access database, stamped with today's date as
    ''' dd/MM/yyyy text. Nothing is sent when either value is empty, and database errors are
    ''' swallowed.
    ''' </summary>
    Private Sub insertrows(ByVal camp As String, ByVal email As String)
        Dim connstring = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & AppPaths.mesdocs & "\campagnes_zenbeno.accdb;Persist Security Info=False;"
        Dim conn = New OleDbConnection(connstring)
        Dim sql = "INSERT INTO campagnes (campagne, email, ladate) VALUES (?, ?, ?)"
        Dim ladate = Now.ToString("dd/MM/yyyy")
        Try

            If email.Length > 0 And camp.Length > 0 Then
                conn.Open()

                Dim mycmd As OleDbCommand = New OleDbCommand(sql, conn)
                Dim da As OleDbDataAdapter = New OleDbDataAdapter(mycmd)
                mycmd.CommandType = CommandType.Text
                ' OLE DB binds the ? placeholders by position, so these three calls must stay in
                ' the same order as the VALUES list; the names are not used for matching.
                mycmd.Parameters.AddWithValue("@campagne", camp)
                mycmd.Parameters.AddWithValue("@email", email)
                mycmd.Parameters.AddWithValue("@ladate", ladate)
                mycmd.ExecuteNonQuery()
            Else

            End If
        Catch ex As Exception
        Finally
            conn.Close()
        End Try
    End Sub

    Private Sub Button20_Click(sender As Object, e As EventArgs)
        aide2.Show()
    End Sub
    ''' <summary>
    ''' DoEvents lets queued window messages run so the flag is seen by a crawl loop that is still
    ''' going.
    ''' </summary>
    Private Sub btnarret_Click(sender As Object, e As EventArgs) Handles btnarreter.Click
        arret = True
        Application.DoEvents()
    End Sub
    Private Function getdomain(ByVal url As String)
        Dim items As String() = Split(url, "/")
        Return Replace(items(2), "www.", "")
    End Function
    ''' <summary>
    ''' Processes list1 as a queue of links, always working on item 0. Each allowed, unvisited link
    ''' is fetched by getpage, which appends new links to the end of the queue. The loop ends when
    ''' the queue is empty, arret is set, more than 6 seconds have passed since debut, or myurl's
    ''' domain is not the crawl domain. After the loop, the queue and URL state are always cleared.
    ''' </summary>
    Private Sub crawl(ByVal myurl As String)
        If arret = False Then
            list1.Visible = True
            While list1.Items.Count > 0
                If arret = True Then
                    Exit While
                End If
                If DateDiff(DateInterval.Second, debut, Now()) > 6 Then
                    list1.Items.RemoveAt(0)
                    Exit While
                End If

                Console.WriteLine(getdomain(myurl) & " / " & domain & vbCrLf)
                If getdomain(myurl) <> domain Then
                    Exit While
                End If
                ' Links containing any of these words are dropped without being fetched; the match
                ' is a plain substring test, so "feedback" matches "back".
                If InStr(1, list1.Items(0), "mailto") Then
                ElseIf InStr(1, list1.Items(0), "google") Then

                ElseIf InStr(1, list1.Items(0), "adobe") Then

                ElseIf InStr(1, list1.Items(0), "microsoft") Then

                ElseIf InStr(1, list1.Items(0), "yahoo") Then

                ElseIf InStr(1, list1.Items(0), "javascript") Then

                ElseIf InStr(1, list1.Items(0), "ieframe") Then

                ElseIf InStr(1, list1.Items(0), "back") Then

                ElseIf InStr(1, list1.Items(0), "apple") Then

                ElseIf InStr(1, list1.Items(0), "abonnez") Then

                Else
                    If Not list.ContainsKey(list1.Items(0).ToString) Then
                        getpage(list1.Items(0).ToString)
                        list.Add(list1.Items(0).ToString, 1)
                    End If

                End If
                ' The item is removed whether or not it was fetched, so the loop always moves
                ' forward.
                list1.Items.RemoveAt(0)

            End While

        Else

        End If
        list1.Items.Clear()
        myurl = ""
        adrurl = ""
        fin_butinage = True

    End Sub

    ''' <summary>
    ''' Loads the page in WebBrowser1, waits through functions.Delaycompleted, then queues each
    ''' link whose href passes the filters. On Error Resume Next makes any failing statement, such
    ''' as a missing document, continue with the next one.
    ''' </summary>
    Private Sub getpage(ByVal page As String)
        Dim path = getpath(page)


        On Error Resume Next
        WebBrowser1.Navigate(page)
        functions.Delaycompleted(WebBrowser1, 2)


        For i = 0 To WebBrowser1.Document.Links.Count - 1
            ' A time limit one second longer than crawl's, so a page that is still being scanned
            ' can finish after crawl's check.
            If DateDiff(DateInterval.Second, debut, Now) > 7 Then
                Exit For
            End If
            ' Hrefs with fragments, query strings, parameters, documents, scripts or stylesheets
            ' are never queued.
            If InStr(WebBrowser1.Document.Links(i).GetAttribute("href"), "/#") Then

            ElseIf InStr(WebBrowser1.Document.Links(i).GetAttribute("href"), "?") Then

            ElseIf InStr(WebBrowser1.Document.Links(i).GetAttribute("href"), "=") Then

            ElseIf InStr(WebBrowser1.Document.Links(i).GetAttribute("href"), "pdf") Then

            ElseIf InStr(WebBrowser1.Document.Links(i).GetAttribute("href"), "doc") Then

            ElseIf InStr(WebBrowser1.Document.Links(i).GetAttribute("href"), "xls") Then

            ElseIf InStr(WebBrowser1.Document.Links(i).GetAttribute("href"), ".js") Then

            ElseIf InStr(WebBrowser1.Document.Links(i).GetAttribute("href"), ".css") Then

            Else
                addunique(WebBrowser1.Document.Links(i).GetAttribute("href").ToString, list1)
            End If

        Next

        ' Takes only the first address-like match in the body HTML; matches containing ".png",
        ' such as image file names with an @, are blanked.
        email = Regex.Match(WebBrowser1.Document.Body.InnerHtml, "([a-zA-Z0-9_\-\.]+)@[a-z0-9-]+(\.[a-z0-9-]+)*(\.[a-z]{2,3})").ToString
        If InStr(email, ".png") Then
            email = ""
        End If

        Err.Clear()


    End Sub
    Private Function getpath(ByVal url As String)
        Dim dernierslash = InStrRev(url, "/")
        Dim path = Mid(url, 1, dernierslash)
        If path = "http://" Then path = url
        Return path

    End Function
    ''' <summary>
    ''' Setting Text selects a matching item if one exists; SelectedIndex stays -1 only when none
    ''' matches, and only then is the string added. A side effect is that a matching item becomes
    ''' selected.
    ''' </summary>
    Private Sub addunique(ByVal stringtoadd As String, ByVal lst As ListBox)
        lst.Text = stringtoadd
        If lst.SelectedIndex = -1 Then
            lst.Items.Add(stringtoadd)
        End If

    End Sub
    Private Sub Button1_Click_1(sender As Object, e As EventArgs)
        Process.Start("https://www.help-site.example/aide_excel.php")
    End Sub


    ''' <summary>
    ''' Loads collecte.txt through the ODBC text driver into a table bound to the grid. The driver
    ''' reads Schema.ini from the Dbq folder, so a copy is placed there from the startup folder on
    ''' first use.
    ''' </summary>
    Private Sub btn_csv_to_access_Click(sender As Object, e As EventArgs) Handles btn_csv_to_access.Click
        If Not (System.IO.File.Exists(AppPaths.mesdocs & "\Schema.ini")) Then
            System.IO.File.Copy(Application.StartupPath & "\Schema.ini", AppPaths.mesdocs & "\Schema.ini")
        End If

        Dim Path = AppPaths.mesdocs
        Dim file = "collecte.txt"
        Dim ConnStr As String = "Driver={Microsoft Text Driver (*.txt; *.csv)};Dbq=" & Path & ";Extended Properties=""Text;HDR=No;FMT=Delimited"";"
        Dim Cnx As New OdbcConnection(ConnStr)

        Dim sql = "SELECT * FROM [" & file & "]"
        Dim da As New OdbcDataAdapter(sql, Cnx)
        Dim DT As New DataTable

        ' Adding the Boolean column before Fill makes "selection" the first column, with the
        ' file's columns appended after it.
        DT.Columns.Add("selection", GetType(Boolean))
        da.Fill(DT)

        ContactGrid.DataSource = DT
        ' A column named NoName, when the driver produces one, is dropped from the grid.
        If ContactGrid.Columns.Contains("NoName") Then
            ContactGrid.Columns.Remove("NoName")
        End If

        nombre_enr = DT.Rows.Count.ToString

        detectchamps()

        ' The counter always starts at record 1 out of the grid's row count.
        lblcompteur.Text = 1 & " / " & ContactGrid.Rows.Count
        Application.DoEvents()

        If Not (AppState.licence) Then MsgBox("nombre de capture limitées en version d'essai!")

    End Sub

    ''' <summary>
    ''' Rebuilds the field list from every grid column header, including "ident", which is listed
    ''' but hidden in the grid.
    ''' </summary>
    Private Sub detectchamps()
        cmbchamps.Items.Clear()
        For i = 0 To ContactGrid.Columns.Count - 1
            cmbchamps.Items.Add(ContactGrid.Columns(i).HeaderText.ToString)
            If ContactGrid.Columns(i).HeaderText.ToString = "ident" Then
                ContactGrid.Columns(i).Visible = False
            End If
        Next


    End Sub

    ''' <summary>
    ''' Searches the map for the address of the current row, then its town, then "France", with spaces
    ''' turned into plus signs. For example, "12 rue X" and "Paris" give "q=12+rue+X+Paris+France".
    ''' </summary>
    Private Sub GoogleMapsToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles GoogleMapsToolStripMenuItem1.Click
        Dim ad = ContactGrid.Rows(ContactGrid.CurrentCellAddress.Y).Cells(2).Value.ToString
        Dim recherche = ad & " " & ContactGrid.Rows(ContactGrid.CurrentCellAddress.Y).Cells(4).Value.ToString & " France"
        Dim num = Regex.Match(ad, "[0-9]{1,4}").ToString
        ad = Trim(Replace(ad, num, ""))
        ad = Replace(ad, ",", " ")

        gps.Show()
        gps.WBG.Navigate("https://maps.google.com/maps?q=" & Replace(recherche, " ", "+"))


    End Sub

    Private Sub QuitterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QuitterToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub btnpagespro_Click(sender As Object, e As EventArgs) Handles btnpagespro.Click
        MsgBox("temporairement indisponible")

    End Sub
    ''' <summary>
    ''' Adds each enrichment column only when it is missing, so repeated calls add no duplicates.
    ''' The field list is then rebuilt so the combo box shows the new headers; the "ca" column is
    ''' shown with the header "CA".
    ''' </summary>
    Private Sub addcols2()
        If Not (ContactGrid.Columns.Contains("siren")) Then
            ContactGrid.Columns.Add("siren", "siren")
        End If
        If Not (ContactGrid.Columns.Contains("naf")) Then
            ContactGrid.Columns.Add("naf", "naf")
        End If
        If Not (ContactGrid.Columns.Contains("forme")) Then
            ContactGrid.Columns.Add("forme", "forme")
        End If

        If Not (ContactGrid.Columns.Contains("capital")) Then
            ContactGrid.Columns.Add("capital", "capital")
        End If
        If Not (ContactGrid.Columns.Contains("dirigeant")) Then
            ContactGrid.Columns.Add("dirigeant", "dirigeant")
        End If
        If Not (ContactGrid.Columns.Contains("ets")) Then
            ContactGrid.Columns.Add("ets", "ets")
        End If
        If Not (ContactGrid.Columns.Contains("ca")) Then
            ContactGrid.Columns.Add("ca", "CA")
        End If
        If Not (ContactGrid.Columns.Contains("ebe")) Then
            ContactGrid.Columns.Add("ebe", "ebe")
        End If
        If Not (ContactGrid.Columns.Contains("resultats")) Then
            ContactGrid.Columns.Add("resultats", "Résultats")
        End If
        If Not (ContactGrid.Columns.Contains("creation")) Then
            ContactGrid.Columns.Add("creation", "création")
        End If
        If Not (ContactGrid.Columns.Contains("effectifs")) Then
            ContactGrid.Columns.Add("effectifs", "effectifs")
        End If
        If Not (ContactGrid.Columns.Contains("fb")) Then
            ContactGrid.Columns.Add("fb", "fb")
        End If
        detectchamps()
    End Sub

End Class
