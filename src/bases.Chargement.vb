Imports System.IO
Imports System.Text
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Partial Public Class bases
    Inherits System.Windows.Forms.Form

#Region "declaration des var"
    ''' <summary>
    ''' Counts the lines of a text file read as Windows-1252 and stores the count in nombre_enr; an
    ''' empty file gives 0.
    ''' </summary>
    Private Sub comptage(ByVal fichier As String)
        Dim lecteur As New StreamReader(fichier, System.Text.Encoding.GetEncoding(1252))
        Dim nombre As Integer = 0
        ' Peek returns -1 at end of stream, so the loop reads one line per pass until nothing is
        ' left; a last line without a line break is still counted.
        Do Until lecteur.Peek < 0
            lecteur.ReadLine()
            nombre = nombre + 1
        Loop ' on lit et dénombre les lignes jusqu’à la fin du fichier

        lecteur.Close()
        nombre_enr = nombre
    End Sub
#End Region
#Region "private sub"
    ''' <summary>
    ''' Loads the records first, so that the masking at the end acts on rows that are already in the
    ''' grid; window state and delay are restored in between.
    ''' </summary>
    Private Sub bases_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' Any exception from loading or from restoring the window state is swallowed by the
            ' empty Catch, so the form still opens, possibly with an empty grid.
            Call btn_csv_to_access_Click(sender, e)
            Dim maximize As String = GetSetting("ZENBENO", "Options", "Maximized2", "")
            ' Only the saved value "1" maximizes; the default empty string and any other value
            ' give a normal window.
            If maximize = "1" Then
                Me.WindowState = FormWindowState.Maximized
            Else : WindowState = FormWindowState.Normal
            End If
            WebBrowser1.ScriptErrorsSuppressed = True
        Catch ex As Exception

        Finally
            ' Kept in Finally so the delay is restored even when loading fails; the saved string
            ' is converted to the Decimal that Value expects.
            Dim valeurdelai As String = GetSetting("ZENBENO", "Options", "delai", "6")
            Numdelay.Value = valeurdelai
        End Try
        ' Runs after the Try block whatever its outcome, so an unlicensed copy masks whatever rows
        ' were loaded.
        If Not AppState.licence Then 'on masque une partie des données uniquement en version demo.
            Call mask_data() 'On masque une partie des données.
        End If
    End Sub

    ''' <summary>
    ''' Overwrites grid cells in place, so the full values are no longer held by the grid once this
    ''' has run.
    ''' </summary>
    Private Sub mask_data()
        Try
            For i = 0 To ContactGrid.Rows.Count - 1
                ' Column 5 is always cut to its first four characters plus "######", so
                ' "0123456789" becomes "0123######"; Mid returns the whole string when it is
                ' shorter than four characters.
                ContactGrid.Rows(i).Cells(5).Value = Mid(ContactGrid.Rows(i).Cells(5).Value, 1, 4) & "######"
                ' Fax and phone-like values of eight characters or fewer are left as they are;
                ' longer ones keep four characters.
                If ContactGrid.Rows(i).Cells(6).Value.ToString.Length > 8 Then
                    ContactGrid.Rows(i).Cells(6).Value = Mid(ContactGrid.Rows(i).Cells(6).Value, 1, 4) & "######"
                End If
                If ContactGrid.Rows(i).Cells(7).Value.ToString.Length > 8 Then
                    ContactGrid.Rows(i).Cells(7).Value = Mid(ContactGrid.Rows(i).Cells(7).Value, 1, 4) & "######"
                End If
                If ContactGrid.Rows(i).Cells(8).Value.ToString.Length > 8 Then
                    ContactGrid.Rows(i).Cells(8).Value = Mid(ContactGrid.Rows(i).Cells(8).Value, 1, 3) & "....."
                End If
                If ContactGrid.Rows(i).Cells(9).Value.ToString.Length > 8 Then
                    ContactGrid.Rows(i).Cells(9).Value = Mid(ContactGrid.Rows(i).Cells(9).Value, 1, 3) & "....."
                End If

            Next
        Catch ex As Exception

        End Try


    End Sub


#End Region
End Class
