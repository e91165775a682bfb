#Region "Imports"
Imports System
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.IO
Imports System.IO.File
Imports System.Text.RegularExpressions
Imports vb = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.Data.Odbc
Imports System.Net.Mail

Imports System.Management
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports System.Net.Sockets

#End Region

Partial Public Class bases
    Inherits System.Windows.Forms.Form

    Private Sub ExportDataGridContentToCSVFile()

        Me.Cursor = Cursors.WaitCursor
        ' Header texts are taken in the grid's column index order, so the first CSV line matches
        ' the cell order of each row below.
        Dim headers() As String = (From header As DataGridViewColumn In ContactGrid.Columns Select header.HeaderText).ToArray()
        ' Skips the placeholder new row and writes an empty string for any cell whose value is
        ' Nothing. The query is deferred and only runs inside the writing loop.
        Dim rows As IEnumerable(Of String()) = From row As DataGridViewRow In ContactGrid.Rows Where Not row.IsNewRow Select (From cell As DataGridViewCell In row.Cells Select If(cell.Value IsNot Nothing, cell.Value.ToString(), "")).ToArray()

        ' Overwrites any existing collecte.csv in the documents folder, using StreamWriter's
        ' default UTF-8 encoding.
        Using csvFile As StreamWriter = New StreamWriter(AppPaths.mesdocs & "\collecte.csv")
            csvFile.WriteLine(String.Join(";", headers))
            For Each row As String() In rows
                csvFile.WriteLine(String.Join(";", row))
            Next row
        End Using
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub DGV_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactGrid.SelectionChanged
        Try
            ' CurrentCellAddress.Y is zero-based, so the third row (Y = 2) shows "3 / n". With no
            ' current cell, Y is -1 and the counter shows 0.
            repere = (ContactGrid.CurrentCellAddress.Y + 1).ToString
            ' Any exception here is swallowed and the label keeps its previous text.
            lblcompteur.Text = repere & " / " & ContactGrid.Rows.Count
        Catch ex As Exception
        End Try
    End Sub

    Private Sub boutsuppr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles boutsuppr.Click

        Dim Rep As Object
        Rep = MsgBox("Etes-vous sûr de vouloir effacer la dernière capture?", MsgBoxStyle.YesNo)
        ' Only a Yes answer goes on to wipe the files and reload the grid.
        If Rep = MsgBoxResult.Yes Then
            ' Append is False, so both files are truncated: every collected row is lost and only
            ' the header line written below remains. Code page 1252 is used for both files.
            Dim monfichier As New StreamWriter(AppPaths.mesdocs & "\collecte.txt", False, System.Text.Encoding.GetEncoding(1252))
            Dim csv As New StreamWriter(AppPaths.mesdocs & "\collecte.csv", False, System.Text.Encoding.GetEncoding(1252))
            ' Writes the eleven field names separated by tabs, with a trailing tab after the last
            ' name.
            monfichier.WriteLine("Nom" & ControlChars.Tab & "adresse" & ControlChars.Tab & "cp" & ControlChars.Tab & "ville" & ControlChars.Tab & "tel" & ControlChars.Tab & "fax" & ControlChars.Tab & "mobile" & ControlChars.Tab & "mail" & ControlChars.Tab & "siteweb" & ControlChars.Tab & "activ" & ControlChars.Tab & "comment" & ControlChars.Tab)
            csv.WriteLine("Nom" & ";" & "adresse" & ";" & "cp" & ";" & "ville" & ";" & "tel" & ";" & "fax" & ";" & "mobile" & ";" & "mail" & ";" & "siteweb" & ";" & "activ" & ";" & "comment" & ";")
            monfichier.Close()
            csv.Close()
            ' Copies Schema.ini from the program folder only when the documents folder has none,
            ' so an existing copy is never replaced. The Text Driver reads Schema.ini from the
            ' folder it queries.
            If File.Exists(AppPaths.mesdocs & "\Schema.ini") = False Then
                File.Copy(Application.StartupPath & "\Schema.ini", AppPaths.mesdocs & "\Schema.ini")
            End If


            ' Dbq names the folder, and each file in that folder is read as a table.
            Dim connectionstring As String = "Driver={Microsoft Text Driver (*.txt; *.csv)};Dbq=" & AppPaths.mesdocs & ";Extended Properties=""Text;HDR=No;FMT=Delimited"";"
            Dim connec As New OdbcConnection(connectionstring)
            Dim fichier_txt As New OdbcDataAdapter("SELECT * FROM [" & "collecte.txt" & "]", connec)
            Dim t As New DataTable
            ' Adding the Boolean column before Fill makes it the first grid column. Fill then
            ' appends the columns returned by the driver.
            t.Columns.Add("selection", GetType(Boolean))
            fichier_txt.Fill(t)
            ContactGrid.DataSource = t
            Dim li As Integer
            For li = (ContactGrid.Columns.Count - 1) To 0 Step -1
                ' Columns whose header reads "NoName" are dropped from the grid only; the
                ' DataTable keeps them.
                If ContactGrid.Columns.Item(li).HeaderText.ToString = "NoName" Then ContactGrid.Columns.RemoveAt(li)
            Next
            nombre_enr = t.Rows.Count.ToString

            Call detectchamps()
            'preparation du numéro de ligne
            lblcompteur.Text = 1 & " / " & ContactGrid.Rows.Count
        End If
    End Sub

    Private Sub btnpagespro_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnpagespro.MouseLeave
        Label2.Visible = False
    End Sub

    Private Sub btnpagespro_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnpagespro.MouseMove
        ' The hint appears only for unlicensed users, and MouseLeave hides it again.
        If AppState.licence = False Then Label2.Visible = True
    End Sub

    ''' <summary>
    ''' Each tick does nothing.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
    End Sub


End Class
