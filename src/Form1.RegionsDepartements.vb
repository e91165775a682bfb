Imports System.Management
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "variables globales"


#End Region

#Region "variables d'objets"

#End Region

    ''' <summary>
    ''' Adds this search's listing count to the counter row matched by the key in lacle, then
    ''' always closes the connection; any error is reported instead of being raised to the
    ''' caller.
    ''' </summary>
    Private Sub uploading()
        Dim mycommand As New MySqlCommand
        Try

            ConnectDatabase()

            ' nbcapt is an Integer, so the text holds a plain number; with 12 listings the
            ' statement reads compteur = compteur + 12, while the key goes in as the @auth
            ' parameter.
            Dim aRequet As String = "UPDATE zenbeno SET compteur = compteur + " & nbcapt & " WHERE auth = @auth"
            With mycommand
                .Connection = conn
                .CommandType = CommandType.Text
                .CommandText = aRequet
                .Parameters.AddWithValue("@auth", lacle)

                .ExecuteNonQuery()
            End With

        Catch ex As Exception

            ' The first trace is replaced at once; the one built from the exception starts at
            ' the frame where it was thrown, with file line numbers when debug symbols are
            ' present.
            Dim trace = New StackTrace(True)
            trace = New StackTrace(ex, True)

            ' The report is keyed by this method's name and joins the Err number, Erl, the
            ' throwing frame's line and the message into one string.
            error_rapport(System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Number) & " ligne: " & Erl() & " stackline: " & trace.GetFrame(0).GetFileLineNumber().ToString() & " : " & ex.Message)
        Finally
            ' Runs after success and after failure, so the connection is released even when
            ' the update throws.
            DisconnectDatabase()
        End Try


    End Sub


    ''' <summary>
    ''' Does the same counter update as uploading, then flags the usage row for the address in
    ''' ipadr, with both statements sent over one connection and one command object.
    ''' </summary>
    Private Sub uploading_pb()

        Dim mycommand As New MySqlCommand

        ConnectDatabase()

        Dim aRequet As String = "UPDATE zenbeno SET compteur = compteur + " & nbcapt & " WHERE auth = @auth"
        With mycommand
            .Connection = conn
            .CommandType = CommandType.Text
            .CommandText = aRequet
            .Parameters.AddWithValue("@auth", lacle)

            .ExecuteNonQuery()
        End With
        ' IGNORE makes MySQL turn errors it can skip into warnings; when no row matches the
        ' address, the statement changes nothing and raises nothing.
        aRequet = "UPDATE IGNORE ip_usage SET test = 1 WHERE ip = @ip"
        With mycommand
            .Connection = conn
            .CommandType = CommandType.Text
            .CommandText = aRequet
            ' The command still carries @auth from the first statement; clearing it means this
            ' statement sends only @ip.
            .Parameters.Clear()
            .Parameters.AddWithValue("@ip", ipadr)

            .ExecuteNonQuery()
        End With
        DisconnectDatabase()
    End Sub


#Region "baseregdept"

    ''' <summary>
    ''' Each item change raises lvreg_ItemChecked, so checking every region also checks every
    ''' department listed under it.
    ''' </summary>
    Private Sub btn_reg_Click(sender As System.Object, e As System.EventArgs) Handles btn_reg.Click

        Dim i As Integer
        For i = 0 To lvreg.Items.Count - 1
            lvreg.Items(i).Checked = True
        Next


    End Sub

    ''' <summary>
    ''' Through lvreg_ItemChecked, unchecking every region also unchecks all their departments,
    ''' including any the user checked by hand.
    ''' </summary>
    Private Sub btreg_aucun_Click(sender As System.Object, e As System.EventArgs) Handles btreg_aucun.Click

        Dim i As Integer
        For i = 0 To lvreg.Items.Count - 1
            lvreg.Items(i).Checked = False
        Next


    End Sub

    ''' <summary>
    ''' Copies one region's new check state to its departments in lvdept, finding each row by
    ''' arithmetic on the department number rather than by looking up its text.
    ''' </summary>
    Private Sub lvreg_ItemChecked(sender As Object, e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvreg.ItemChecked

        ' N turns a department number into a zero-based index: department 67 sits at row 66
        ' because chargedept starts at 01.
        Dim N = 1
        ' Departments after 75 move down 19 rows because chargedept lists 75 as twenty rows,
        ' 75001 to 75020; so 89 is found at 89 + 19 - 1 = 107.
        Dim Ncorse = 19


        Select Case e.Item.Index

            Case 0 'Alsace
                ' Every line copies the region's state, so unchecking a region also clears its
                ' departments, even ones checked on their own.
                lvdept.Items(67 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(68 - N).Checked = lvreg.Items(e.Item.Index).Checked

            Case 1 'Aquitaine
                lvdept.Items(24 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(33 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(40 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(47 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(64 - N).Checked = lvreg.Items(e.Item.Index).Checked

            Case 2 'Auvergne
                lvdept.Items(3 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(15 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(43 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(63 - N).Checked = lvreg.Items(e.Item.Index).Checked

            Case 3 'Basse Normandie
                lvdept.Items(14 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(50 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(61 - N).Checked = lvreg.Items(e.Item.Index).Checked

            Case 4 'bourgogne
                lvdept.Items(21 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(58 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(71 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(89 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked

            Case 5 'bretagne
                lvdept.Items(22 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(29 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(35 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(56 - N).Checked = lvreg.Items(e.Item.Index).Checked

            Case 6 'centre
                lvdept.Items(18 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(28 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(36 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(37 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(41 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(45 - N).Checked = lvreg.Items(e.Item.Index).Checked


            Case 7 'champagne ardenne
                lvdept.Items(8 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(10 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(51 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(52 - N).Checked = lvreg.Items(e.Item.Index).Checked

            Case 8 'corse
                ' Department 20 is one row at index 19; the list has no separate rows for it.
                lvdept.Items(20 - N).Checked = lvreg.Items(e.Item.Index).Checked


            Case 9 'franche comte
                lvdept.Items(25 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(39 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(70 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(90 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked

            Case 10 'haute normandie
                lvdept.Items(27 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(76 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked

            Case 11 'ile de france
                ' i from 0 to 19 covers indexes 74 to 93, which hold 75001 to 75020, so the
                ' whole block for 75 follows the region.
                For i As Integer = 0 To 19
                    lvdept.Items(75 - N + i).Checked = lvreg.Items(e.Item.Index).Checked
                Next
                ' From here the offset applies: 77 + 19 - 1 = 96, the row just after 76 at 94
                ' and 77 at 95... with 76 at index 94, 77 lands at 95 plus the shift, giving
                ' 96 as listed.
                lvdept.Items(77 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(78 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(91 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(92 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(93 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(94 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(95 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked

            Case 12 'Languedoc
                lvdept.Items(11 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(30 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(34 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(48 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(66 - N).Checked = lvreg.Items(e.Item.Index).Checked

            Case 13 'Limousin
                lvdept.Items(19 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(23 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(87 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked


            Case 14 'Lorraine
                lvdept.Items(54 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(55 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(57 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(88 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked


            Case 15 'Midi Pyrenees
                lvdept.Items(9 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(12 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(31 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(32 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(46 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(65 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(81 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(82 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked


            Case 16 'Nord pas de calais
                lvdept.Items(59 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(62 - N).Checked = lvreg.Items(e.Item.Index).Checked


            Case 17 'outre mer
                ' 96 + 19 - 1 = 114 is the first row after 95 (index 113), which holds 971;
                ' the six lines reach 976 at index 119.
                lvdept.Items(96 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(97 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(98 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(99 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(100 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(101 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked

            Case 18 'Pays de loire
                lvdept.Items(44 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(49 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(53 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(72 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(85 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked

            Case 19 'Picardie
                lvdept.Items(2 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(60 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(80 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked
            Case 20 'Poitou charentes
                lvdept.Items(16 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(17 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(79 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(86 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked

            Case 21 'PACA
                lvdept.Items(4 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(5 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(6 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(13 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(83 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(84 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked
            Case 22 'Rhone Alpes
                lvdept.Items(1 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(7 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(26 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(38 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(42 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(69 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(73 - N).Checked = lvreg.Items(e.Item.Index).Checked
                lvdept.Items(74 - N).Checked = lvreg.Items(e.Item.Index).Checked

            Case 23 'Monaco
                ' 102 + 19 - 1 = 120, the last row, which chargedept fills with 98000.
                lvdept.Items(102 + Ncorse - N).Checked = lvreg.Items(e.Item.Index).Checked

            Case 24

        End Select

    End Sub


    ''' <summary>
    ''' Fills the region list; each label's number list is for display only, and the handler
    ''' above reads only the row position.
    ''' </summary>
    Private Sub chargereg()
        lvreg.Items.Add("Alsace 67 68")
        lvreg.Items.Add("Aquitaine 24 33 40 47 64")
        lvreg.Items.Add("Auvergne 03 15 43 63")
        lvreg.Items.Add("Basse Normandie 14 50 61")
        lvreg.Items.Add("Bourgogne 21 58 71 89")
        lvreg.Items.Add("Bretagne 22 29 35 56")
        lvreg.Items.Add("Centre 18 28 36 37 41 45")
        lvreg.Items.Add("Champagne Ardenne 08 10 51 52")
        lvreg.Items.Add("Corse 20")
        lvreg.Items.Add("Franche-Comté 25 39 70 90")
        lvreg.Items.Add("Haute Normandie 27 76")
        lvreg.Items.Add("Ile de France 75 77 78 91 92 93 94 95")
        lvreg.Items.Add("Languedoc Roussillon 11 30 34 48 66")
        lvreg.Items.Add("Limousin 19 23 87")
        lvreg.Items.Add("Lorraine 54 55 57 88")
        lvreg.Items.Add("Midi Pyrénées 09 12 31 32 46 65 81 82")
        lvreg.Items.Add("Nord Pas de Calais 59 62")
        lvreg.Items.Add("Outre Mer 971 972 973 974 975 976")
        lvreg.Items.Add("Pays de loire 44 49 53 72 85")
        lvreg.Items.Add("Picardie 02 60 80")
        lvreg.Items.Add("Poitou Charentes 16 17 79 86")
        lvreg.Items.Add("Provence Alpes Cote d'azur 04 05 06 13 83 84")
        lvreg.Items.Add("Rhône Alpes 01 07 26 38 42 69 73 74")
        lvreg.Items.Add("Monaco Principauté 98")


    End Sub

    ''' <summary>
    ''' Builds 121 rows: indexes 0 to 73 for 01 to 74, 74 to 93 for 75001 to 75020, 94 to 113
    ''' for 76 to 95, 114 to 119 for 971 to 976, and 120 for 98000.
    ''' </summary>
    Private Sub chargedept()
        '01 à 74, puis:
        '75001 à 75020
        '76 à 95, puis:
        '971 à 976 et monaco

        Dim c As Integer
        For c = 1 To 74
            ' The "00" pattern pads to two digits, so 3 becomes "03", which matches the labels
            ' in chargereg.
            lvdept.Items.Add(Format(c, "00"))
        Next

        For c = 75001 To 75020
            lvdept.Items.Add(Format(c, "00000"))
        Next

        For c = 76 To 95
            lvdept.Items.Add(Format(c, "00"))
        Next

        For c = 971 To 976
            lvdept.Items.Add(Format(c, "000"))
        Next
        ' Added last, so it takes index 120, the row the region handler addresses for the
        ' final region.
        lvdept.Items.Add("98000")
    End Sub

    ''' <summary>
    ''' Switches the form between the two directories: it shows the fields that search needs,
    ''' resets demarrage, sets cible and loads the site's start page into the browser.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        lblpatience.Visible = True
        lblpatience.Text = "Patientez..."

        Select Case TabControl1.SelectedIndex

            Case 0 'pagesjaunes
                Label2.Visible = False
                Label3.Visible = False
                txtcp.Visible = False
                StreetTextBox.Visible = False
                Label4.Visible = False
                NameTextBox.Visible = False

                demarrage = False
                ' Runs after demarrage is reset, so updatevar sees the state of a search that
                ' has not yet started.
                updatevar()
                cible = "Onglet PJ"


                Browser.Navigate("https://www.pagesjaunes.fr")

                btn_reg.Visible = True
                btreg_aucun.Visible = True
                lvdept.Visible = True
                lvreg.Visible = True
                Me.BackColor = Color.Gold
                chkcumul.Visible = True

            Case 1 'pagesblanches
                Label2.Visible = True
                Label3.Visible = True
                txtcp.Visible = True
                StreetTextBox.Visible = True
                Label4.Visible = True
                NameTextBox.Visible = True

                demarrage = False
                updatevar()
                cible = "PB"

                Browser.Navigate("https://www.pagesjaunes.fr/pagesblanches")

                btn_reg.Visible = False
                btreg_aucun.Visible = False
                lvdept.Visible = False
                lvreg.Visible = False
                Me.BackColor = Color.White
                chkcumul.Visible = True

                ' Only the residential tab waits here, so its search fields are there before
                ' btnrech2 fills them.
                Delaycompleted(Browser, 6)

        End Select
        ' The wait label is shown only while this handler runs and is hidden before it
        ' returns.
        lblpatience.Visible = False
        lblpatience.Text = ""

    End Sub

    ''' <summary>
    ''' Saves window and checkbox settings, may open the contact page in the default browser,
    ''' then ends the program.
    ''' </summary>
    Private Sub QuitterToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles QuitterToolStripMenuItem.Click

        If WindowState = FormWindowState.Maximized Then
            ' SaveSetting writes under the current user's Visual Basic program settings key,
            ' so the values persist between runs.
            SaveSetting("ZENBENO", "Options", "Maximized1", "1")
        Else
            SaveSetting("ZENBENO", "Options", "Maximized1", "0")
        End If
        ' The CheckState value is stored as its number, 0, 1 or 2, so it must be read back as
        ' that number.
        SaveSetting("ZENBENO", "Options", "captemail", chkemails.CheckState)
        SaveSetting("ZENBENO", "Options", "proximite", chkprox.CheckState)

        If licence = False Then
            System.Diagnostics.Process.Start("https://www.vendor-site.example/contactez-nous.php?avis=1")
        End If
        ' The End statement that follows stops the process at once, without the normal form
        ' closing events, which is why the settings are written first.
        Me.Cursor = Cursors.Default
        End
    End Sub
#End Region

    ''' <summary>
    ''' Starts a residential search: it resets the listing count and its display, checks the
    ''' inputs, shows the stop button, then calls insert_titre and trouverpb in that order.
    ''' </summary>
    Private Sub btnrech2_Click(sender As System.Object, e As System.EventArgs) Handles btnrech2.Click
        Label8.Visible = False
        ' Reset before the checks, so a search that fails a check still shows zero.
        nbcapt = 0
        tbcompte.Text = nbcapt.ToString
        cible = "PB"

        ' A postcode or town is required; without it the method stops before arret or the stop
        ' button are touched.
        If txtcp.TextLength = 0 Then
            MsgBox("Choisissez un code postal ou une ville")
            Exit Sub
        End If

        ' And evaluates both lengths; the search goes on when at least one of street or name
        ' is filled.
        If StreetTextBox.TextLength = 0 And NameTextBox.TextLength = 0 Then
            MsgBox("Combinaison obligatoire: Ville + adresse OU Ville + Nom")
            Exit Sub
        Else


            arret = False
            btnarret.Visible = True
            insert_titre()
            trouverpb()


        End If


    End Sub

    Private Sub trouverpb()
        ' Fills the page's own search inputs as well; trouverpb then goes to its built
        ' address, so the navigation decides which results are shown.
        Browser.Document.GetElementById("quoiqui").SetAttribute("value", NameTextBox.Text)
        Browser.Document.GetElementById("ou").SetAttribute("value", Trim(txtcp.Text) & " " & StreetTextBox.Text)

        If NameTextBox.TextLength > 0 Then
            ' Spaces become plus signs and accents are removed by SupprimerAccents; name "Jean
            ' Dupont", street "rue Haute", town "Lille" gives
            ' quoiqui=Jean+Dupont&ou=rue+Haute+Lille, and proximite is the checkbox state as a
            ' number.
            lapage = "https://www.pagesjaunes.fr/pagesblanches/recherche?quoiqui=" & SupprimerAccents(Replace(NameTextBox.Text, " ", "+")) & "&ou=" & SupprimerAccents(Replace(StreetTextBox.Text, " ", "+")) & "+" & SupprimerAccents(Replace(txtcp.Text, " ", "+")) & "&proximite=" & chkprox.CheckState & "&carte=0"

            Browser.Navigate(lapage)
        Else
            ' With no name, only the street and town go in ou, which is why btnrech2 needs a
            ' street when the name is empty.
            lapage = "https://www.pagesjaunes.fr/pagesblanches/recherche?ou=" & SupprimerAccents(Replace(StreetTextBox.Text, " ", "+")) & "+" & SupprimerAccents(Replace(txtcp.Text, " ", "+")) & "&proximite=" & chkprox.CheckState & "&carte=0"

            Browser.Navigate(lapage)

        End If

        ' Gives the result page time to load before verifresults inspects it; the label is
        ' only for logging.
        Delay(4, "trouverpb 2136")

        lblpatience.Visible = True
        lblpatience.Text = "Patientez..."

        ' A True result ends the search here, before demarrage is set or anything is
        ' collected.
        If verifresults() = True Then
            Exit Sub
        End If
        ' Set just before verifsuiv, so demarrage is True from this point of a search onward.
        demarrage = True
        verifsuiv()
        Delay(2, "trouverpb 1542")

        If loquace = True Then
            Console.WriteLine("pagestotales " & pagestotales & vbCrLf)
        End If

        ' When more pages exist, the page on screen is collected first so its listings are not
        ' skipped when pagesuivante moves on.
        If suiv = True Then
            updatevar()
            collectedatapb() 'une premiere collecte afin d'alimenter la liste

            If loquace = True Then
                Console.WriteLine("trouverpb" & vbCrLf)
            End If

            pagesuivante()

        ElseIf pagestotales = 1 Then

            If loquace = True Then
                Console.WriteLine("une page seult" & vbCrLf)
            End If

            ' One page only: collect it once, then wait on the table without paging.
            collectedatapb() 'une premiere collecte afin d'alimenter la liste

            attente_table(7)
        Else

            If loquace = True Then
                Console.WriteLine("fin" & vbCrLf)
            End If

            ' No next page and pagestotales is not 1: nothing is collected here, and the
            ' method only waits on the table.
            attente_table(7)

        End If


    End Sub

End Class
