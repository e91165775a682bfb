Imports System.Text
Imports System.Data.Odbc
Imports System.IO

Partial Public Class bases
    Inherits System.Windows.Forms.Form

    Private Sub btn_export2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_export2.Click
        Dim sdFile As SaveFileDialog
        Dim nfich As Integer
        Dim myStream As System.IO.StreamWriter
        Dim n, nsel As Integer
        Dim lig As Integer
        Dim istx As Boolean

        ' The grid has no new-row placeholder (AllowUserToAddRows is False), so the last row is
        ' tested too. The loop exits at the first ticked row, so nfich is only ever 0 or 1.
        For n = 0 To ContactGrid.RowCount - 1
            If ContactGrid.Rows(n).Cells(0).Value.ToString = "True" Then
                nfich += 1
                Exit For
            End If
        Next
        If nfich = 0 Then
            MsgBox("Cochez au moins une fiche!")
            Exit Sub
        End If

        sdFile = New SaveFileDialog

        Try
            sdFile.Filter = "Excel (*.csv)|*.csv|Texte Tab (*.txt)|*.txt"               'choix de l'extension
            sdFile.ShowDialog()                                                        'afficher le dialog/toujours dans dossier du choix precedent

            ' Picks tab or semicolon output by searching the chosen path for "txt". For example,
            ' "C:\out\liste.txt" gives InStr > 0, so the file is tab-separated.
            If InStr(sdFile.FileName, "txt") = 0 Then istx = False Else istx = True    'stocker l'extension

            ' A cancelled dialog leaves FileName empty, so a length under 5 is treated as no
            ' choice.
            If sdFile.FileName.Length < 5 Then MsgBox("opération abandonnée") : Exit Sub

            Me.Cursor = Cursors.WaitCursor
            ' Code page 1252 writes accented French text as single bytes, matching the ANSI
            ' character set the import declares in Schema.ini.
            myStream = New StreamWriter(sdFile.FileName, False, System.Text.Encoding.GetEncoding(1252))
            Dim ligne As String = ""
            ' Starts at column 1 so the tick column is not exported. Every header gets a separator
            ' after it, including the last one, so the header line ends with one.
            For n = 1 To ContactGrid.ColumnCount - 1                  'saisir les intitulés des colonnes
                If istx = True Then ligne = ligne & ContactGrid.Columns(n).HeaderText.ToString & vbTab Else ligne = ligne & ContactGrid.Columns(n).HeaderText.ToString & ";"
            Next
            myStream.WriteLine(ligne)
            ligne = ""

            Dim ncol As Integer                                    'saisir chaque ligne des données si cochée
            ncol = ContactGrid.Columns.Count

            ' Walks every row and writes only those whose tick cell reads "True", one line per
            ' row.
            For n = 0 To ContactGrid.Rows.Count - 1
                If ContactGrid.Rows(n).Cells(0).Value.ToString = "True" Then
                    If istx = True Then
                        ' Every header case appends the cell text and then a tab, so all columns
                        ' are written as they are. An empty cell (Nothing) still adds a tab, so
                        ' later values stay under their headers.
                        For lig = 1 To ContactGrid.Columns.Count - 1                                       'mise en forme pour texte tab
                            If IsNothing(ContactGrid.Rows(n).Cells(lig).Value) Then ligne = ligne & vbTab : Continue For
                            Select Case ContactGrid.Columns(lig).HeaderText.ToString
                                Case "cp"
                                    ligne = ligne & ContactGrid.Rows(n).Cells(lig).Value.ToString & vbTab
                                Case "mobile", "tel", "fax"
                                    ligne = ligne & ContactGrid.Rows(n).Cells(lig).Value.ToString & vbTab
                                Case "siren"
                                    ligne = ligne & ContactGrid.Rows(n).Cells(lig).Value.ToString & vbTab
                                Case Else
                                    ligne = ligne & ContactGrid.Rows(n).Cells(lig).Value.ToString & vbTab
                            End Select
                        Next

                    Else
                        For lig = 1 To ContactGrid.Columns.Count - 1                    'mise en forme pour csv
                            ' As in the tab branch, an empty cell still adds a separator so the
                            ' columns stay aligned in the CSV.
                            If IsNothing(ContactGrid.Rows(n).Cells(lig).Value) Then ligne = ligne & ";" : Continue For
                            Select Case ContactGrid.Columns(lig).HeaderText.ToString
                                Case "cp"
                                    ligne = ligne & ContactGrid.Rows(n).Cells(lig).Value.ToString & ";"
                                Case "mobile", "tel", "fax"
                                    ligne = ligne & ContactGrid.Rows(n).Cells(lig).Value.ToString & ";"
                                Case "siren"
                                    ligne = ligne & ContactGrid.Rows(n).Cells(lig).Value.ToString & ";"
                                Case Else
                                    ligne = ligne & ContactGrid.Rows(n).Cells(lig).Value.ToString & ";"
                            End Select
                        Next
                        For lig = 1 To ncol - ContactGrid.Columns.Count - 1
                            ligne = ligne & ";" 'saisir autant de point virgule que de colonnes restantes
                        Next
                    End If

                    myStream.WriteLine(ligne)
                    ligne = ""
                    ' nsel counts exported rows. Without a licence, the export stops right after
                    ' the fifth row is written. For example, with 12 ticked rows only the first 5
                    ' reach the file.
                    nsel += 1
                    If Not AppState.licence And nsel >= 5 Then MsgBox("export limité à 5 lignes en version de démonstration") : Exit For

                End If

            Next
            myStream.Close()
            ' The completion message follows a full export only, and is shown only to licensed
            ' users, because demo users already got the row-limit message.
            If AppState.licence Then MsgBox("export terminé vers " & sdFile.FileName)
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' The Finally block runs even after an error or an early Exit Sub: the file is closed
            ' there too, so what was written is flushed and the file is not left locked.
            If Not IsNothing(myStream) Then myStream.Close()

            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btn_tout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_tout.Click
        Dim i As Integer
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Includes the last grid row. Any exception ends the loop without a message, and
            ' Finally still restores the cursor.
            For i = 0 To ContactGrid.RowCount - 1
                ContactGrid.Rows(i).Cells("selection").Value = True
            Next

        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btn_rien_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_rien.Click
        Dim i As Integer
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Same walk as btn_tout, writing False into the tick column of every row.
            For i = 0 To ContactGrid.RowCount - 1
                ContactGrid.Rows(i).Cells("selection").Value = False
            Next

        Catch ex As Exception
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btn_supprdecoches_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_supprdecoches.Click
        Dim n As Integer
        Try
            Me.Cursor = Cursors.WaitCursor
            ' If the first row is the new-row placeholder, the grid holds no data, so nothing is
            ' removed.
            If ContactGrid.Rows(0).IsNewRow Then Exit Sub
            For n = 0 To ContactGrid.Rows.Count - 1
                ' Rows are marked for deletion by selecting them, because removing rows inside
                ' this index loop would shift the indexes still to be visited. Rows the user had
                ' already selected are in SelectedRows too and are removed along with them.
                If ContactGrid.Rows(n).Cells(0).Value.ToString <> "True" Then ContactGrid.Rows(n).Selected = True
            Next

            For Each row As DataGridViewRow In ContactGrid.SelectedRows

                ' Stops at the placeholder row, which the grid does not allow to be removed.
                If row.IsNewRow Then Exit For
                ' The row is removed from the bound table, which the grid follows on .NET and Mono alike.
                CType(row.DataBoundItem, DataRowView).Delete()

            Next
            ' Shows the current position and the new total. If there is no current row, the
            ' exception clears the counter instead.
            lblcompteur.Text = ContactGrid.CurrentRow.Index + 1 & "/" & ContactGrid.Rows.Count
        Catch ex As Exception
            lblcompteur.Text = ""
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub btn_cocher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_cocher.Click

        Dim ncol As Integer
        Dim n As Integer
        ' With On Error Resume Next, a row whose cell cannot be read (for example a Nothing value)
        ' is skipped, and the loop goes on to the next row.
        On Error Resume Next
        ncol = ContactGrid.Columns("selection").Index

        Select Case cmbchoice.Text
            Case "commencant par"

                For n = 0 To ContactGrid.RowCount - 1
                    ' The column is taken by cmbchamps.SelectedIndex, so the list order must match
                    ' the grid column order. InStr returns a 1-based position, so 1 means the cell
                    ' starts with the text. For example, "Paris" searched for "Pa" gives 1 and is
                    ' ticked; "Lyon Pa" gives 6 and is not.
                    If InStr(ContactGrid.Rows(n).Cells(cmbchamps.SelectedIndex).Value.ToString, Txtcontenu.Text) = 1 Then
                        ContactGrid.Rows(n).Cells(ncol).Value = True
                    End If
                Next

            Case "contenant"
                For n = 0 To ContactGrid.RowCount - 1
                    ' Any position above 0 ticks the row. For example, "Lyon Pa" searched for "Pa"
                    ' gives 6, so it is ticked here but not by "commencant par".
                    If InStr(ContactGrid.Rows(n).Cells(cmbchamps.SelectedIndex).Value.ToString, Txtcontenu.Text) > 0 Then
                        ContactGrid.Rows(n).Cells(ncol).Value = True
                    End If
                Next
        End Select
    End Sub

    Private Sub btn_decocher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_decocher.Click
        Dim ncol As Integer
        Dim n As Integer
        On Error Resume Next
        ncol = ContactGrid.Columns("selection").Index

        Select Case cmbchoice.Text
            Case "commencant par"

                For n = 0 To ContactGrid.RowCount - 1
                    ' Only rows that are already ticked are tested, so unticked rows stay as they
                    ' are.
                    If ContactGrid.Rows(n).Cells(ncol).Value.ToString = "True" Then
                        ' Unlike btn_cocher, the column is looked up by cmbchamps.Text. The combo
                        ' text must therefore equal a grid column name, or the lookup fails and
                        ' the row is skipped by On Error Resume Next.
                        If InStr(ContactGrid.Rows(n).Cells(cmbchamps.Text).Value.ToString, Txtcontenu.Text) = 1 Then
                            ContactGrid.Rows(n).Cells(ncol).Value = False
                        End If
                    End If
                Next

            Case "contenant"
                For n = 0 To ContactGrid.RowCount - 1
                    If ContactGrid.Rows(n).Cells(ncol).Value.ToString = "True" Then
                        If InStr(ContactGrid.Rows(n).Cells(cmbchamps.Text).Value.ToString, Txtcontenu.Text) > 0 Then
                            ContactGrid.Rows(n).Cells(ncol).Value = False
                        End If
                    End If
                Next
        End Select
    End Sub

    Private Sub LinkLabel2_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Process.Start("https://www.commentcamarche.net/faq/893-adresses-des-serveurs-pop-et-smtp-des-principaux-fai")
    End Sub

    Private Sub DGV_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ContactGrid.CellContentClick
        ' Ends the edit as soon as the checkbox is clicked, so the new tick goes into Value at
        ' once. The other handlers read Value.ToString and would not see the change while the cell
        ' is still being edited.
        If e.ColumnIndex = 0 Then 'sortir de l'edition de la cellule checkbox
            ContactGrid.EndEdit()
        End If
    End Sub


    Private Sub emailsuppl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles emailsuppl.Click
        MsgBox("fonction momentanément indisponible")

        btnarreter.Enabled = False
    End Sub

    ''' <summary>
    ''' Returns True when some value in column 5 appears again in a later row. n counts the rows
    ''' that have at least one later match, and the inner Exit For stops at the first match. With no
    ''' return type given, the Boolean comes back as Object.
    ''' </summary>
    Function verifdoubles_tel()                             'verifier si nos__tel existent en double
        Dim s As String
        Dim n As Integer
        Dim i, j As Integer
        For i = 0 To ContactGrid.Rows.Count - 1                     'comparer à chaque ligne
            ' The same column 5 is the key used by the Radiotel2 branch of the duplicate removal.
            s = ContactGrid.Rows(i).Cells(5).Value.ToString         'is doublon ?
            For j = i + 1 To ContactGrid.Rows.Count - 1
                If ContactGrid.Rows(j).Cells(5).Value.ToString = s Then n += 1 : Exit For
            Next
        Next
        If n > 0 Then Return True Else Return False
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btndoubl2.Click
        Dim pointeur As Integer
        Dim int As String
        Dim j As Integer
        Dim i, r, k As Integer

        Try
            ' pointeur is only recounted below and is not read afterwards.
            pointeur = 0
            Label8.Visible = True
            ProgressBar1.Visible = True
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = ContactGrid.Rows.Count
            attente()
' The label marks the start of a pass. Each pass marks duplicates, removes them and recounts. The
' pass repeats through GoTo until one removes no rows.
s:
            ' Saves the row count before this pass. Comparing it with the count after removal
            ' decides whether to stop.
            i = ContactGrid.Rows.Count
            If Radionomadr2.Checked = True Then
                For r = 0 To ContactGrid.Rows.Count - 1
                    ' The key is columns 1 and 2 joined with no separator. Every later row with
                    ' the same key is selected for removal, so the first occurrence is kept. For
                    ' example, rows 0, 3 and 7 sharing a key lose rows 3 and 7.
                    int = ContactGrid.Rows(r).Cells(1).Value.ToString & ContactGrid.Rows(r).Cells(2).Value.ToString
                    For j = r + 1 To ContactGrid.Rows.Count - 1                   'déselectionner la suivante comme doublon trouvé
                        If ContactGrid.Rows(j).Cells(1).Value.ToString & ContactGrid.Rows(j).Cells(2).Value.ToString = int Then ContactGrid.Rows(j).Selected = True
                    Next
                Next

            ElseIf Radiotel2.Checked = True Then

                For r = 0 To ContactGrid.Rows.Count - 1
                    int = ContactGrid.Rows(r).Cells(5).Value.ToString
                    For j = r + 1 To ContactGrid.Rows.Count - 1                       'désélectionner la suivante comme doublon trouvé 
                        If ContactGrid.Rows(j).Cells(5).Value.ToString = int Then ContactGrid.Rows(j).Selected = True
                    Next
                Next

            ElseIf Radiofax2.Checked = True Then

                ' When chknuls2 is ticked, fax values shorter than 10 characters are also removed.
                ' For example, "0123" (4 characters) goes, and a full 10-digit number is kept.
                If chknuls2.Checked = True Then
                    For k = 0 To ContactGrid.Rows.Count - 1                                'déselectionner les nuls
                        If ContactGrid.Rows(k).Cells(6).Value.ToString.Length < 10 Then ContactGrid.Rows(k).Selected = True
                    Next
                End If
                ContactGrid.Refresh()

                For k = 0 To ContactGrid.Rows.Count - 1    'vérifier par tous les enr
                    int = ContactGrid.Rows(k).Cells(6).Value.ToString
                    For j = k + 1 To ContactGrid.Rows.Count - 1                     'désélectionner la suivante comme doublon trouvé
                        ' Empty fax values are never matched with each other, so rows with a blank
                        ' fax are not removed as duplicates of one another.
                        If ContactGrid.Rows(j).Cells(6).Value.ToString = int And Not int.Length = 0 Then ContactGrid.Rows(j).Selected = True
                    Next
                Next

            ElseIf Radiomail2.Checked Then

                If chknuls2.Checked = True Then
                    For k = 0 To ContactGrid.Rows.Count - 1                                                                'déselectionner les nuls
                        ' When chknuls2 is ticked, any email shorter than 7 characters is removed,
                        ' which also removes the empty ones.
                        If ContactGrid.Rows(k).Cells(8).Value.ToString.Length < 7 Then ContactGrid.Rows(k).Selected = True
                    Next
                End If
                ContactGrid.Refresh()

                For k = 0 To ContactGrid.Rows.Count - 1
                    int = ContactGrid.Rows(k).Cells(8).Value.ToString
                    For j = k + 1 To ContactGrid.Rows.Count - 1    'désélectionner la suivante comme doublon trouvé
                        ' The length check keeps blank emails from being treated as duplicates of
                        ' each other.
                        If ContactGrid.Rows(j).Cells(8).Value.ToString = int And ContactGrid.Rows(j).Cells(8).Value.ToString.Length > 0 Then ContactGrid.Rows(j).Selected = True
                    Next
                Next

            ElseIf Radiosite.Checked Then

                If chknuls2.Checked Then
                    For k = 0 To ContactGrid.Rows.Count - 1
                        ' For websites, only a completely empty column 9 counts as missing when
                        ' chknuls2 is ticked.
                        If ContactGrid.Rows(k).Cells(9).Value.ToString.Length = 0 Then ContactGrid.Rows(k).Selected = True
                    Next
                End If
                ContactGrid.Refresh()

                For k = 0 To ContactGrid.Rows.Count - 1
                    int = ContactGrid.Rows(k).Cells(9).Value.ToString
                    For j = k + 1 To ContactGrid.Rows.Count - 1    'désélectionner la suivante comme doublon trouvé
                        ' Same rule as email: only non-empty website values can match.
                        If ContactGrid.Rows(j).Cells(9).Value.ToString = int And ContactGrid.Rows(j).Cells(9).Value.ToString.Length > 0 Then ContactGrid.Rows(j).Selected = True
                    Next
                Next


            Else
                MsgBox("Choisissez une option")
            End If

            ' The progress bar is not advanced during the passes. It is reset and hidden here,
            ' before the removal step.
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = ContactGrid.Rows.Count
            Label8.Visible = False
            ProgressBar1.Visible = False
            ProgressBar1.Maximum = 100
            ProgressBar1.Value = 0

            lblcompteur.Text = ContactGrid.Rows.Count.ToString & " fiches"
            'supprimer les éléments sélectionnés
            For Each row As DataGridViewRow In ContactGrid.SelectedRows
                ' The row is removed from the bound table, which the grid follows on .NET and Mono alike.
                CType(row.DataBoundItem, DataRowView).Delete()
            Next

            pointeur = 0
            ' Recounts the ticked rows into pointeur. Nothing shown reads it afterwards.
            For k = 0 To ContactGrid.Rows.Count - 1
                If ContactGrid.Rows(k).Cells(0).Value.ToString = "True" Then pointeur += 1
            Next
            If ContactGrid.Rows.Count > 0 Then
                lblcompteur.Text = ContactGrid.CurrentRow.Index + 1 & "/" & ContactGrid.Rows.Count
            Else
                lblcompteur.Text = "0/" & ContactGrid.Rows.Count
            End If

            ' If this pass removed nothing, the search is done. Otherwise it jumps back and runs
            ' another full pass on the smaller grid.
            If i = ContactGrid.Rows.Count Then fini() : Exit Sub
            If i <> ContactGrid.Rows.Count Then
                GoTo s
            End If
        Catch ex As Exception
            ' The passes end with fini() above; after an error the progress display is hidden
            ' and the wait cursor restored here.
            MsgBox(ex.Message)
            Label8.Visible = False
            ProgressBar1.Visible = False
            fini()
        Finally
        End Try
    End Sub


    Private Sub btnimport2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnimport2.Click
        ' Copies the Schema.ini shipped beside the executable into mesdocs the first time, so that
        ' folder always has one.
        If Not File.Exists(mesdocs & "\Schema.ini") Then File.Copy(Application.StartupPath & "\Schema.ini", mesdocs & "\Schema.ini")
        Dim chemin As String = ""
        Dim fich As String = ""
        Dim fd As New OpenFileDialog
        Dim Connection As OdbcConnection
        Dim dataAdapter As OdbcDataAdapter
        Dim dt As DataTable

        Try
            ' The rows are walked from a copy, so removing them does not change the collection being
            ' walked.
            If ContactGrid.Rows.Count > 0 Then
                For Each row As DataGridViewRow In ContactGrid.Rows.Cast(Of DataGridViewRow)().ToList()
                    ContactGrid.Rows.Remove(row)
                Next          'vider le datagrid
            End If
            ' Unbinds the previous table before a new one is bound.
            ContactGrid.DataSource = Nothing

            fd.Filter = "Texte et Excel|*.txt;*.csv"                 'choisir le fichier à importer
            fd.ShowDialog()

            If fd.FileName.Length < 5 Then MsgBox("opération abandonnée") : Exit Sub
            Me.Cursor = Cursors.WaitCursor
            ' Splits the chosen path at the last directory separator. For example, "C:\data\liste.csv"
            ' gives chemin "C:\data" and fich "liste.csv". The ODBC text driver treats the folder as
            ' the database and the file as a table.
            chemin = Mid(fd.FileName, 1, InStrRev(fd.FileName, IO.Path.DirectorySeparatorChar) - 1)            'extraire le nom du fichier
            fich = Mid(fd.FileName, InStrRev(fd.FileName, IO.Path.DirectorySeparatorChar) + 1)

            'créer le schema.ini
            Dim fichier As System.IO.StreamWriter
            ' Creates a new Schema.ini in the file's folder when there is none and the folder is
            ' not mesdocs. Otherwise a section for this file is appended, so importing the same
            ' file again adds another section with the same name.
            If Not File.Exists(chemin & "\Schema.ini") And mesdocs <> chemin Then         'si direct/serveur alors pas de schema
                fichier = New IO.StreamWriter(chemin & "\Schema.ini", False)
                fichier.WriteLine("[" & fich & "]")
                ' MaxScanRows=0 makes the driver scan every row to choose column types.
                ' CharacterSet=ANSI matches the code page 1252 used by the export.
                fichier.WriteLine("MaxScanRows=0")
                fichier.WriteLine("CharacterSet=ANSI")
                ' The ".csv" test must agree with the export: CSV files are read with ';' and
                ' other files with tabs, so files the tool exports can be imported again.
                If InStr(fd.FileName, "csv") <> 0 Then fichier.WriteLine("Format=Delimited(;)") Else fichier.WriteLine("Format = TabDelimited")
                Dim ret As Object = MsgBox("Le fichier a-t-il des titres de colonnes ?", MsgBoxStyle.YesNo, "Titre colonnes")
                ' ColNameHeader in Schema.ini tells the driver whether the first line holds column
                ' names or data.
                If ret = MsgBoxResult.Yes Then fichier.WriteLine("ColNameHeader=True") Else fichier.WriteLine("ColNameHeader=False")
                fichier.Close()
            Else
                Dim fichier2 As StreamWriter
                fichier2 = New StreamWriter(chemin & "\Schema.ini", True)
                fichier2.WriteLine("[" & fich & "]")
                fichier2.WriteLine("MaxScanRows=0")
                fichier2.WriteLine("CharacterSet=ANSI")
                If InStr(fd.FileName, "csv") <> 0 Then fichier2.WriteLine("Format=Delimited(;)") Else fichier2.WriteLine("Format = TabDelimited")
                Dim ret As Object = MsgBox("Le fichier a-t-il des titres de colonnes ?", MsgBoxStyle.YesNo, "Titre colonnes")
                If ret = MsgBoxResult.Yes Then fichier2.WriteLine("ColNameHeader=True") Else fichier2.WriteLine("ColNameHeader=False")
                fichier2.Close()
            End If

            'conn txt csv
            Dim strcon As String = ""
            If InStr(fd.FileName, "csv") <> 0 Then
                ' Dbq points at the folder, not the file. The file itself is named as the table in
                ' the SELECT below.
                strcon = "Driver={Microsoft Text Driver (*.txt; *.csv)};Dbq=" & chemin & ";Extended Properties=""Text;HDR=No;FMT=Delimited"";"
            Else
                strcon = "Driver={Microsoft Text Driver (*.txt; *.csv)};Dbq=" & chemin & ";Extended Properties=""text;HDR=No;FMT=Delimited"""
            End If

            Connection = New OdbcConnection(strcon)
            dataAdapter = New OdbcDataAdapter("SELECT * FROM [" & fich & "]", Connection)
            dt = New DataTable

            ' Adding the Boolean column before Fill makes it column 0, ahead of the file's
            ' columns. Every Cells(0) check relies on this. Its values start empty, so every row
            ' begins unticked.
            dt.Columns.Add("selection", GetType(System.Boolean))           'créer la colonne de sélection
            dataAdapter.Fill(dt)                                          'extraire les données dans la table
            ContactGrid.DataSource = dt
            ' Runs backwards so that removing a column does not shift the indexes not yet checked.
            For i = ContactGrid.Columns.Count - 1 To 0 Step -1                           'supprimer les colonnes au titre NoName
                If ContactGrid.Columns(i).HeaderText.ToString = "NoName" Then ContactGrid.Columns.RemoveAt(i)
            Next
            ' The count is turned into a string and then converted back to an Integer when it is
            ' stored in nombre_enr.
            nombre_enr = dt.Rows.Count.ToString                       ' compter le nombre de lignes
            lblcompteur.Text = "1 / " & nombre_enr

            detectchamps()
            MsgBox("Sélection importée de " & fd.FileName)

            If Not File.Exists(chemin & "\Schema.ini") And mesdocs <> chemin Then My.Computer.FileSystem.DeleteFile(chemin & "\Schema.ini")

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            MsgBox(ex.Message)
            Me.Cursor = Cursors.Default
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btn_supprcoches_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_supprcoches.Click
        Dim n As Integer
        Try
            Me.Cursor = Cursors.WaitCursor
            ' As in btn_supprdecoches, a grid that holds only the placeholder row is left alone.
            If ContactGrid.Rows(0).IsNewRow Then Exit Sub
            For n = 0 To ContactGrid.Rows.Count - 1
                ' Selects the ticked rows so that they, along with any rows already selected, are
                ' removed in the loop below.
                If ContactGrid.Rows(n).Cells(0).Value.ToString = "True" Then ContactGrid.Rows(n).Selected = True
            Next

            For Each row As DataGridViewRow In ContactGrid.SelectedRows            'supprimer les coches
                If row.IsNewRow Then Exit For
                ' The row is removed from the bound table, which the grid follows on .NET and Mono alike.
                CType(row.DataBoundItem, DataRowView).Delete()
            Next
            lblcompteur.Text = ContactGrid.CurrentRow.Index + 1 & "/" & ContactGrid.Rows.Count
        Catch ex As Exception
            lblcompteur.Text = ""
        Finally
            Me.Cursor = Cursors.Default

        End Try
    End Sub

    Private Sub Numdelay_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Numdelay.ValueChanged
        ' SaveSetting stores the delay as text under the ZENBENO application, section Options, key
        ' delai.
        SaveSetting("ZENBENO", "Options", "delai", Numdelay.Value.ToString)
    End Sub

    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnmarket.Click
        Me.Cursor = Cursors.WaitCursor
        For n = 0 To ContactGrid.RowCount - 1
            ' Unticks every row whose "comment" column contains "marketin", which matches
            ' "marketing" too. A nonzero InStr position counts as True.
            If InStr(ContactGrid.Rows(n).Cells("comment").Value.ToString, "marketin") Then ContactGrid.Rows(n).Cells(0).Value = False
        Next
        Me.Cursor = Cursors.Default
    End Sub

End Class
