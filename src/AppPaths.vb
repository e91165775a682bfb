Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Net
Imports ZENBENO.nsProcessorID

''' <summary>
''' Holds the desktop tool's shared state and helpers around one shared MySQL connection, conn,
''' which every routine opens with ConnectDatabase and closes with DisconnectDatabase, plus a second
''' connection, conn2, with its own pair. controle is the startup licence check: it fixes ladate
''' through GettingDate, reads the key from a text file under mesdocs, checks status, machine
''' binding and maintenance age against the server, shows the results on Form1 and records the
''' access. Most routines send failures to error_rapport, which reuses conn and closes it when done,
''' so a report leaves conn closed in the middle of the failing routine. The remaining helpers check
''' SIREN checksums, delete e-mail records, read the published version and fill Form1's category
''' list.
''' </summary>
Module AppPaths
    ' Declaration des variables
    Public delai_entre_pages As Integer = 5
    Public detection_robot As Boolean
    Public proc_inverse As Boolean = False
    ''' <summary>
    ''' ladate is filled by GettingDate, auth holds the first line of the licence file, and lacle
    ''' receives auth only when controle finds the licence active.
    ''' </summary>
    Public ladate, lang, lacle As String
    Public auth As String = ""
    Public nbrefiches As Long
    Public letype As String
    Public nbrecat, compteur As Integer
    Public suspend As Boolean
    ''' <summary>
    ''' The single connection shared by every helper here; because it is opened only when closed and
    ''' closed whenever a helper finishes, nested calls such as error_rapport share and close it.
    ''' </summary>
    Public conn As New MySqlConnection
    ''' <summary>
    ''' Used only through ConnectDatabase2 and DisconnectDatabase2.
    ''' </summary>
    Public conn2 As New MySqlConnection
    ''' <summary>
    ''' Folder under the user's Documents where controle looks for the licence file.
    ''' </summary>
    Public mesdocs As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\Zenbeno_data"
    ''' <summary>
    ''' Written as the author column of error reports when auth is not empty.
    ''' </summary>
    Public ipadr As String = "000"
    ''' <summary>
    ''' versite receives the version number that verver extracts from the server message.
    ''' </summary>
    Public cible, versite As String
    ''' <summary>
    ''' When True, verver and crawl_google print their intermediate values to the console.
    ''' </summary>
    Public loquace As Boolean = True
    Public msgfin_affiche As Boolean


    ''' <summary>
    ''' Returns False for non-numeric input or a wrong length, otherwise applies a Luhn-style
    ''' checksum to the first nine digits: even positions are doubled, results of 10 or more have 9
    ''' taken off, and the total must be a multiple of 10.
    ''' </summary>
    Public Function Siren_IsValid(ByVal pvValue) As Boolean

        Dim lnRes As Integer
        Dim lnI As Integer
        Dim lnSommeControle As Integer
        Dim lbStatus As Boolean = False
        If Not IsNumeric(pvValue) Then
            Siren_IsValid = False
            Exit Function
        End If
        ' Only values of exactly fourteen characters get past this check; leading zeros count.
        If Not Len(pvValue) = 14 Then
            Siren_IsValid = False
            Exit Function
        End If
        If pvValue = "00000000000000" Then
            Siren_IsValid = False
            Exit Function
        End If
        lnSommeControle = 0
        lnI = 1

        ' Example with leading digits 732829320: positions 2, 4, 6 and 8 give 3→6, 8→16→7, 9→18→9,
        ' 2→4, so the sum is 7+6+2+7+2+9+3+4+0 = 40, which is divisible by 10, so the result is
        ' True.
        Do While lnI <= 9
            lnRes = CType(Mid(pvValue, lnI, 1), Integer)
            If lnI Mod 2 = 0 Then
                lnRes = lnRes * 2
            End If
            If lnRes >= 10 Then
                lnSommeControle = lnSommeControle + (lnRes - 9)
            Else
                lnSommeControle = lnSommeControle + lnRes
            End If
            lnI = lnI + 1
        Loop

        If lnSommeControle Mod 10 = 0 Then
            lbStatus = True
        End If
        Return lbStatus

    End Function

    ''' <summary>
    ''' Runs two statements in one command: deletes every telsmails row whose email contains the
    ''' given text anywhere and blanks the mail column of matching data rows; an empty string makes
    ''' both patterns match every non-null value.
    ''' </summary>
    Public Sub delmail(ByVal email As String)
        Try
            ConnectDatabase()
            Dim sqlString As String = "DELETE FROM telsmails WHERE email LIKE CONCAT('%', @email, '%'); UPDATE data set mail = '' WHERE mail LIKE CONCAT('%', @email, '%');"
            Dim command As MySqlCommand = New MySqlCommand
            With command
                .Connection = conn
                .CommandType = System.Data.CommandType.Text
                .CommandText = sqlString
                .Parameters.AddWithValue("@email", email)
                .ExecuteNonQuery()
            End With
        Catch ex As System.Exception
            error_rapport(Reflection.MethodBase.GetCurrentMethod().Name, (Err.Number & " : " + ex.Message))
        Finally
            ' Runs after success or failure, so the shared connection is always closed on exit.
            DisconnectDatabase()
        End Try
    End Sub


    ''' <summary>
    ''' Reads the message stored for the 'V9' row and keeps only the version number found in it in
    ''' versite, or an empty string when nothing matches.
    ''' </summary>
    Public Sub verver()
        Dim vervar, sqlquery20 As String
        vervar = ""
        sqlquery20 = ""
        ' controle version
        ' créer la connexion et le command
        Dim command As MySqlCommand = New MySqlCommand
        'Se connecter à la base de données
        ConnectDatabase()
        'Créer la commande
        With command
            .Connection = conn
            ' Gives the version query at most ten seconds before the command fails.
            .CommandTimeout = 10
            .CommandType = System.Data.CommandType.Text
        End With

        'retrouver la version actuelle

        sqlquery20 = "SELECT message FROM messages WHERE logiciel LIKE 'V9'"

        ' version zenbeno
        With command
            .Connection = conn
            .CommandType = CommandType.Text
            .CommandText = sqlquery20
            vervar = .ExecuteScalar
        End With

        If loquace = True Then Console.WriteLine("res:" & vervar & vbNewLine)

        ' Takes the first match of a major digit 8 or 9, a dot, one digit, a dot and one or two
        ' digits; for example "Nouvelle version 9.4.12" gives "9.4.12".
        Dim request = System.Text.RegularExpressions.Regex.Match(vervar, "[8-9][.][0-9][.]([0-9]{1,2})").ToString()
        versite = request

        DisconnectDatabase()
    End Sub

    ''' <summary>
    ''' Inserts one row into errors with the time, author, failing routine, message, program version
    ''' and OS details; any exception here is swallowed so that reporting never raises into the
    ''' caller's Catch block.
    ''' </summary>
    Public Sub error_rapport(ByVal proc As String, ByVal mess As String)
        'enregistrement des erreurs
        Try
            ConnectDatabase()
            Dim sqlstring As String = "INSERT INTO errors (id, jour, auth, proc, message, verlog, verwin) VALUES ('', @jour, @auth, @proc, @message, @verlog, @verwin)"
            Dim auteur As String = ""
            Dim bits As String = ""

            If auth.Length = 0 Then
                auteur = auth
            Else
                auteur = ipadr
            End If
            If System.Environment.Is64BitOperatingSystem Then
                bits = "64bits"
            Else
                bits = "32bits"
            End If

            ' créer la connexion et le command
            Dim command As MySqlCommand = New MySqlCommand
            With command
                .Connection = conn
                .CommandType = System.Data.CommandType.Text
                .CommandText = sqlstring
                ' The timestamp comes from the local clock, formatted for a MySQL datetime column.
                .Parameters.AddWithValue("@jour", Format(Now, "yyyy-MM-dd HH:mm:ss"))
                .Parameters.AddWithValue("@auth", auteur)
                .Parameters.AddWithValue("@proc", proc)
                .Parameters.AddWithValue("@message", mess)
                .Parameters.AddWithValue("@verlog", String.Format("Version {0}", My.Application.Info.Version.ToString))
                .Parameters.AddWithValue("@verwin", My.Computer.Info.OSFullName.ToString & " / " & My.Computer.Info.OSVersion.ToString & " / " & bits)
                .ExecuteNonQuery()
            End With
            ' Closes conn even when the caller was still using it, because the connection is
            ' shared.
            DisconnectDatabase()
        Catch ex As System.Exception
            ' Cas standard
            ' rien
        End Try
    End Sub

    ''' <summary>
    ''' Downloads the search results page for datas, cuts out the text from the first "rhs_block" up
    ''' to "Commentaires", and matches a ten-digit phone number and a site address in that part; the
    ''' results are only printed to the console.
    ''' </summary>
    Public Sub crawl_google(siret As String, datas As String)

        Dim url As String = "https://www.google.fr/#q=" & Trim(datas)
        Dim site As String = ""
        Dim tel As String = ""
        Dim cadre As String = ""

        Try


            ''Création de la requête
            Dim req As WebRequest = WebRequest.Create(url)

            'Recupération de la réponse
            Dim rep As WebResponse = req.GetResponse

            'Structure nécéssaire à la récupération de la sortie
            Dim rep_stream As IO.Stream = rep.GetResponseStream
            Dim rep_reader As New IO.StreamReader(rep_stream)
            Dim rep_txt As String = rep_reader.ReadToEnd()

            Dim debutpos As Integer = InStr(rep_txt, "rhs_block")
            ' InStr returns positions starting at 1 and 0 when the text is missing, so the length
            ' is the distance between the two markers.
            Dim longueurcad As Integer = InStr(rep_txt, "Commentaires") - debutpos

            If loquace = True Then Console.WriteLine("datas:  " & datas & vbNewLine)
            If loquace = True Then Console.WriteLine("debut:  " & debutpos & vbNewLine)
            If loquace = True Then Console.WriteLine("longueur: " & longueurcad & vbNewLine)

            cadre = Mid(rep_txt, debutpos, longueurcad)

            If loquace = True Then Console.WriteLine("cadrelength: " & cadre.Length & vbNewLine)
            If loquace = True Then Console.WriteLine("cadre: " & cadre & vbNewLine)

            If cadre.Length > 0 Then

                tel = System.Text.RegularExpressions.Regex.Match(cadre, "([0-9]{10})").ToString()
                site = System.Text.RegularExpressions.Regex.Match(cadre, "^(https?:\/\/)?([\da-z\.-]+)\.([a-z\.]{2,6})([\/\w \.-]*)*\/?$").ToString()
                If loquace = True Then Console.WriteLine("tel: " & tel & vbNewLine)
                If loquace = True Then Console.WriteLine("site: " & site & vbNewLine)

            End If
            rep_reader.Close()
        Catch ex As System.Exception
            error_rapport(Reflection.MethodBase.GetCurrentMethod().Name, (Err.Number & " : " + ex.Message))
        Finally
            DisconnectDatabase()
        End Try

    End Sub

    ''' <summary>
    ''' Sets ladate to the database server's current date as yyyy-MM-dd, so licence dates do not
    ''' depend on the local clock; the local date is used only when the query returns no row.
    ''' </summary>
    Public Sub GettingDate()
        Dim Cmd As MySql.Data.MySqlClient.MySqlCommand
        Dim Dr As MySql.Data.MySqlClient.MySqlDataReader

        ' créer la connexion et le command
        ConnectDatabase()
        Cmd = New MySqlCommand("SELECT DATE_FORMAT(CURDATE(), '%Y-%m-%d')", conn)
        Dr = Cmd.ExecuteReader

        'La boucle de lecture des données
        Application.DoEvents()
        If Dr.HasRows Then
            While Dr.Read
                ' Left keeps the first ten characters, which are the yyyy-MM-dd part of the value.
                ladate = Left(Dr.Item(0).ToString(), 10)
            End While
        Else
            ladate = Format(Now, "yyyy-MM-dd")
        End If
        Dr.Close()
        DisconnectDatabase()
    End Sub
    ''' <summary>
    ''' Startup licence check; every path sets the licence flag and the Form1 title, and any
    ''' exception sets the flag to False before it is reported.
    ''' </summary>
    Public Sub controle()

        ' connexion au serveur
        Try
            ' Machine identifier compared below with the processor id stored for the key, which
            ' binds a key to one computer.
            Dim processorId As String = CPUId.GetProcessorId().ToString
            ' Date saine
            Call GettingDate()

            'Fichier Licence
            If File.Exists(mesdocs & "\licence_zenbeno.txt") = True Then
                ' Only the first line is used as the key; an empty file makes index 0 throw, which
                ' ends up in the Catch with the licence off.
                Dim lignes_licence As String() = File.ReadAllLines(mesdocs & "\licence_zenbeno.txt")
                auth = lignes_licence(0) 'clé
                If auth.Length = 0 Then

                    licence = False
                    Form1.Text = "ZENBENO " & My.Application.Info.Version.ToString & " Licence désactivée"
                    Exit Sub
                End If

                ' créer la connexion et le command
                ConnectDatabase()
                query = "SELECT * FROM zenbeno where item = 'ZENBENO' AND auth = @auth"

                Dim Cmd As MySqlCommand = New MySqlCommand(query, conn)
                Cmd.Parameters.AddWithValue("@auth", auth)
                'Créer un DataReader 
                Dim Dr As MySqlDataReader = Cmd.ExecuteReader
                ' No row for this key: the user is told the key is wrong and the purchase page is
                ' opened in the default browser.
                If Not Dr.HasRows Then
                    MsgBox("Clé incorrecte. Achetez une clé!")
                    ' lancer la procédure achat clé internet
                    Call System.Diagnostics.Process.Start("https://www.zenbeno.example/buy.php")

                    ' fermer connexion
                    If conn.State = ConnectionState.Open Then
                        Dr.Close()
                        DisconnectDatabase()
                        licence = False
                        Exit Sub
                    End If

                Else

                    While Dr.Read
                        ' Column 1 equal to "1" marks a disabled key; column 12 holds the bound
                        ' processor id; only when neither check fails is the licence activated.
                        If Dr.Item(1).ToString = "1" Then
                            Form1.Text = "ZENBENO " & My.Application.Info.Version.ToString & " Licence désactivée " & ladate
                            licence = False 'clé
                        ElseIf Dr.Item(12).ToString <> processorId Then
                            MsgBox("cette clé est déjà installée sur un autre poste. Désactivez-la sur l'autre poste")
                            licence = False
                            Form1.Text = "ZENBENO " & My.Application.Info.Version.ToString
                        Else
                            Form1.Text = "ZENBENO " & My.Application.Info.Version.ToString & " Licence activée " & ladate
                            licence = True 'clé
                            lacle = auth
                            Dim diffdate As Integer
                            ' Counts days since the date in column 2; for example a date 400 days
                            ' old gives 400 > 365, so the renewal page opens and End terminates
                            ' the whole application at once.
                            diffdate = DateDiff(DateInterval.Day, CDate(Dr.Item(2)), Now)
                            If diffdate > 365 Then
                                MsgBox("Renouvellez votre maintenance annuelle")
                                System.Diagnostics.Process.Start("https://www.zenbeno.example/buy_maintenance.php")
                                End
                            End If
                        End If
                    End While
                End If
                ' Fermer la connexion DataReader 
                Dr.Close()
                Dr = Nothing

                'update auth
                Dim sqlquery20 As String = ""
                ' The two statements differ only in the bit column, '64' or '32' from the OS; both
                ' increment the access counter and stamp the last access with the server time.
                If System.Environment.Is64BitOperatingSystem Then
                    sqlquery20 = "UPDATE zenbeno SET version = @version, acces = acces + 1, dateder = NOW(), syst = @syst, bit = '64' WHERE auth = @auth"
                Else
                    sqlquery20 = "UPDATE zenbeno SET version = @version, acces = acces + 1, dateder = NOW(), syst = @syst, bit = '32' WHERE auth = @auth"
                End If

                ' créer la connexion et le command
                Dim command As MySqlCommand = New MySqlCommand
                With command
                    .Connection = conn
                    .CommandType = System.Data.CommandType.Text
                    .CommandText = sqlquery20
                    .Parameters.AddWithValue("@version", My.Application.Info.Version.ToString)
                    .Parameters.AddWithValue("@syst", My.Computer.Info.OSFullName.ToString & " / " & My.Computer.Info.OSVersion.ToString)
                    ' The key comes from lacle, which is set only in the activation branch above.
                    .Parameters.AddWithValue("@auth", lacle)
                    .ExecuteNonQuery()
                End With
                DisconnectDatabase()


            Else
                licence = False
                Form1.Text = "ZENBENO " & My.Application.Info.Version.ToString & " Licence non activée " & ladate
            End If
            ConnectDatabase()
            'affichage du bulletin périodique
            'query
            query = "SELECT message FROM messages WHERE logiciel = 'V9'"

            Dim Cmd1 As MySql.Data.MySqlClient.MySqlCommand
            'Créer un DataReader 
            Cmd1 = New MySqlCommand(query, conn)
            Dim Dr1 As MySql.Data.MySqlClient.MySqlDataReader
            Dr1 = Cmd1.ExecuteReader
            If Dr1.HasRows Then
                While Dr1.Read
                    ' A message containing "BUG" turns the service status link red; the label
                    ' keeps the text of the last row read.
                    If InStr(Dr1.GetString(0).ToString(), "BUG") <> 0 Then Form1.lblticket.LinkColor = Color.Red
                    Form1.lblticket.Text = "Etat du service: " & Format(Now, "dd/MM/yyyy") & " " & Dr1.GetString(0).ToString()
                End While
            End If

            Dr1.Close()
            Dr1 = Nothing


            'affichage du bulletin périodique
            'query
            query = "SELECT message FROM messages WHERE logiciel = 'ZENBENO'"

            Dim Cmd2 As MySql.Data.MySqlClient.MySqlCommand
            'Créer un DataReader 
            Cmd2 = New MySqlCommand(query, conn)
            Dim Dr2 As MySql.Data.MySqlClient.MySqlDataReader
            Dr2 = Cmd2.ExecuteReader
            If Dr2.HasRows Then
                While Dr2.Read

                    ' Shows the current notice with today's local date; as above, only the
                    ' last row stays visible.
                    Form1.lbl_avert.Text = Format(Now, "dd/MM/yyyy") & " " & Dr2.GetString(0).ToString()
                End While
            End If

            Dr2.Close()
            Dr2 = Nothing
            DisconnectDatabase()
        Catch ex As System.Exception
            licence = False
            ' Error number 5 gets a connectivity message for the user; every other error is sent
            ' to error_rapport.
            Select Case Err.Number
                Case 5
                    MsgBox("Vérifiez votre connexion internet." & vbNewLine & vbNewLine & "Si vous ne possédez pas tous les droits sur votre poste, contactez votre administrateur réseau afin que le port 48682 soit ouvert pour accéder à notre serveur 203.0.113.10")
                Case Else
                    error_rapport(Reflection.MethodBase.GetCurrentMethod().Name, (Err.Number & " : " + ex.Message & " : " & Err.Description))
            End Select

        End Try


    End Sub

    ''' <summary>
    ''' Opens conn only when it is Closed, so calling it while conn is already open just reuses it.
    ''' </summary>
    Public Sub ConnectDatabase()
        Static reessai As Boolean

        Try
            If conn.State = ConnectionState.Closed Then
                conn.ConnectionString = "DATABASE=zenbeno_db;" _
                                      & "SERVER=db.zenbeno.example;" _
                                      & "uid=YOUR_DB_USER;" _
                                      & "password=YOUR_DB_PASSWORD"
                conn.Open()
            End If

        Catch myerror As MySqlException

            Select Case Err.Number
                Case 5
                    ' On MySQL error 1203 it calls itself again once to retry, then logs the attempt;
                    ' a second 1203 or any other error with number 5 shows a maintenance message and
                    ' End stops the application.
                    If (myerror.ErrorCode = 1203 Or myerror.Number = 1203) And Not reessai Then
                        reessai = True
                        Call ConnectDatabase()
                        reessai = False
                        error_rapport(Reflection.MethodBase.GetCurrentMethod().Name, ("1203 Err.Number: " & Err.Number & " / ex.ErrorCode : " & myerror.ErrorCode & " / ex.number:" & myerror.Number))
                    Else
                        MessageBox.Show("5: serveur actuellement indisponible (maintenance)" & vbNewLine & myerror.ErrorCode & vbNewLine & "Merci d'essayer ultérieurement", "Erreur accès au serveur", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End
                    End If

                Case Else
                    ' Logs the error and shows it, leaving conn closed, so the caller's next
                    ' command on conn will fail and go to its own Catch.
                    error_rapport(Reflection.MethodBase.GetCurrentMethod().Name, ("Else Err.Number: " & Err.Number & " / ex.ErrorCode : " & myerror.ErrorCode & " / ex.number:" & myerror.Number))
                    MessageBox.Show(conn.State & "/" & Err.Number & ": " & Err.Description & vbNewLine & vbNewLine & myerror.Message, "Erreur serveur", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Select
        End Try

    End Sub

    ''' <summary>
    ''' Closes conn only when it is Open; a close failure is logged through error_rapport, which
    ''' reuses the same connection.
    ''' </summary>
    Public Sub DisconnectDatabase()

        Try
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        Catch myerror As MySqlException
            error_rapport(Reflection.MethodBase.GetCurrentMethod().Name, ("Err.Number: " & Err.Number & " / ex.ErrorCode : " & myerror.ErrorCode & " / ex.number:" & myerror.Number))
        End Try
    End Sub

    ''' <summary>
    ''' Same opening logic for conn2, but when the error is not 1203 it shows the message and logs
    ''' it instead of ending the application.
    ''' </summary>
    Public Sub ConnectDatabase2()
        Static reessai As Boolean

        Try
            If conn2.State = ConnectionState.Closed Then
                conn2.ConnectionString = "DATABASE=zenbeno_db;" _
                                        & "SERVER=db.zenbeno.example;" _
                                        & "uid=YOUR_DB_USER;" _
                                        & "password=YOUR_DB_PASSWORD"
                conn2.Open()
            End If
        Catch myerror As MySqlException

            Select Case Err.Number
                Case 5
                    If (myerror.ErrorCode = 1203 Or myerror.Number = 1203) And Not reessai Then
                        reessai = True
                        Call ConnectDatabase2()
                        reessai = False
                        error_rapport(Reflection.MethodBase.GetCurrentMethod().Name, ("1203 Err.Number: " & Err.Number & " / ex.ErrorCode : " & myerror.ErrorCode & " / ex.number:" & myerror.Number))
                    Else
                        MessageBox.Show("5: serveur actuellement indisponible (maintenance)" & vbNewLine & vbNewLine & "Merci d'essayer ultérieurement", "Erreur accès au serveur", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        error_rapport(Reflection.MethodBase.GetCurrentMethod().Name, ("1203 else Err.Number: " & Err.Number & " / ex.ErrorCode : " & myerror.ErrorCode & " / ex.number:" & myerror.Number))
                    End If

                Case Else
                    error_rapport(Reflection.MethodBase.GetCurrentMethod().Name, ("Else Err.Number: " & Err.Number & " / ex.ErrorCode : " & myerror.ErrorCode & " / ex.number:" & myerror.Number))
                    MessageBox.Show(conn2.State & "/" & Err.Number & ": " & Err.Description & vbNewLine & vbNewLine & myerror.Message, "Erreur serveur", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Select
        End Try

    End Sub

    ''' <summary>
    ''' Closes conn2 only when it is Open.
    ''' </summary>
    Public Sub DisconnectDatabase2()

        Try
            If conn2.State = ConnectionState.Open Then
                conn2.Close()
            End If
        Catch myerror As MySqlException
            error_rapport(Reflection.MethodBase.GetCurrentMethod().Name, ("Err.Number: " & Err.Number & " / ex.ErrorCode : " & myerror.ErrorCode & " / ex.number:" & myerror.Number))
        End Try

    End Sub

    ''' <summary>
    ''' Fills Form1.sousrublist with the category labels from cat, excluding labels that match C
    ''' followed by a digit, empty labels and labels containing '?', in alphabetical order; the
    ''' count goes into the header and nbrecat.
    ''' </summary>
    Public Sub chargerubriques()
        ' chargement de la liste d'affectation
        Dim compteur As Integer
        Try
            Form1.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Form1.lblpatience.Visible = True
            Form1.lblpatience.Text = "Patientez..."
            ' Raised while the list is rebuilt and cleared again in the Finally block.
            suspend = True
            If Form1.sousrublist.Items.Count > 0 Then Form1.sousrublist.Items.Clear()
            ConnectDatabase()

            query = "SELECT libelle FROM cat WHERE libelle not regexp 'C[0-9]' and libelle <> '' and libelle NOT LIKE '%?%' ORDER BY libelle asc"

            Dim Cmd As MySql.Data.MySqlClient.MySqlCommand
            'Créer un DataReader 
            Cmd = New MySqlCommand(query, conn)
            Dim Dr As MySql.Data.MySqlClient.MySqlDataReader
            Dr = Cmd.ExecuteReader
            While Dr.Read
                Form1.sousrublist.Items.Add(Dr.GetString(0))
                ' Every row gets a second column set to "1"; compteur is the index of the item
                ' just added.
                Form1.sousrublist.Items(compteur).SubItems.Add("1")
                compteur += 1
            End While
            'ajout du nombre de rubriques
            Form1.sousrublist.Columns(0).Text = compteur & " rubriques"
            Dr.Close()
            Dr = Nothing
            nbrecat = compteur

        Catch ex As Exception
            error_rapport(Reflection.MethodBase.GetCurrentMethod().Name, (Err.Number & " : " + ex.Message))
        Finally
            Form1.Cursor = System.Windows.Forms.Cursors.Default
            Form1.lblpatience.Text = ""
            DisconnectDatabase()
            ' Runs even after a failure; an empty list has no first item to reset.
            If Form1.sousrublist.Items.Count > 0 Then
                Form1.sousrublist.Items(0).Checked = False
                Form1.sousrublist.Items(0).SubItems(1).Text = "1"
            End If
            suspend = False
        End Try

    End Sub


End Module
