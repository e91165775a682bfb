#Region "Imports"

Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports Microsoft.Win32
Imports System.IO
Imports System.Data.OleDb
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Net.Mail
Imports System.Threading.Thread
#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Private Sub collectedata3()
        Dim myAdd As Boolean
        Dim i As Integer = 0
        Dim wbi As Integer = 0

        Dim ident As String = ""
        Dim titr As String = ""
        Dim social_raiso As String = ""
        Dim urlpj As String = ""
        Dim urlpe As String = ""
        Dim nom As String = ""
        Dim cat As String = ""
        Dim ville As String = ""
        Dim cp As String = ""
        Dim adresse As String = ""
        Dim oldcp As String = ""
        Dim tel As String = ""
        Dim fax As String = ""
        Dim mobile As String = ""
        Dim siteweb As String = ""

        Dim coll As HtmlElementCollection = Browser.Document.GetElementsByTagName("LI")
        Dim addind As String = ""
        Dim prenom As String = ""
        Dim tmptel As String = ""

        Dim recherche As String = ""
        Dim newdic As New Dictionary(Of String, Integer)
        Dim cmd As New MySqlCommand
        Dim sqlins As String = ""
        SqlString = ""
        Dim pos1 As Integer = 0
        On Error Resume Next
        If File.Exists(mesdocs & "\cap.sql") Then
            File.Delete(mesdocs & "\cap.sql")
        End If
        With cmd
            .Connection = conn
            .CommandType = CommandType.Text
        End With
        For Each elem As HtmlElement In coll
            Dim xsp() As String
            Dim nbelem As Integer = 0
            If InStr(elem.GetAttribute("classname"), "bi bi-generic") Then
                wbi = wbi + 1
                tbcompte.Refresh()
                If arret Then
                    Exit For
                End If
                For Each item As HtmlElement In elem.GetElementsByTagName("*")
                    If item.GetAttribute("tagname") = "H3" Then
                        titr = item.InnerText
                        titr = Replace(titr, vbCr, "")
                        titr = Replace(titr, "  ", "")
                        titr = Trim(titr)
                        If loquace Then Console.WriteLine("nom :" & titr)
                    End If

                    If InStr(item.GetAttribute("classname"), "bi-fantomas ") Then
                        ident = Replace(item.GetAttribute("id").ToString, "bi-fantomas-", "")
                        If loquace Then Console.WriteLine("ident3: " & ident)
                    End If

                    If InStr(item.GetAttribute("classname"), "bi-address small") Then
                        cp = Regex.Match(item.InnerText, "[0-9]{5}", RegexOptions.RightToLeft).ToString() 'recup du cp

                        If cp.Length = 0 Then 'erreur parfois sur cp adresse
                            cp = oldcp
                            ville = Mid(item.InnerText, InStr(1, item.InnerText, ",", CompareMethod.Binary) + 1) ' correctif ecart lors extraction d'erreur
                            adresse = Trim(Mid(item.InnerText, 1, InStr(1, item.InnerText, ",", CompareMethod.Binary) - 1))
                        Else
                            ville = Mid(item.InnerText, InStr(1, item.InnerText, cp, CompareMethod.Binary) + 6) ' correctif ecart lors extraction d'erreur
                            adresse = Trim(Mid(item.InnerText, 1, InStr(1, item.InnerText, cp, CompareMethod.Binary) - 2))
                        End If

                        ville = Replace(ville, "+ d'adresses", "")
                        ville = Replace(ville, " Voir le plan", "")
                        ville = Trim(ville)
                        ville = Replace(ville, vbCrLf, "")
                        ville = Replace(ville, vbLf, "")
                        ville = Replace(ville, vbCr, "")
                        ville = Replace(ville, "  ", "")
                        adresse = Replace(adresse, ",", "")
                        adresse = Replace(adresse, vbCrLf, "")
                        adresse = Replace(adresse, vbCr, "")
                        adresse = Replace(adresse, vbLf, "")
                        adresse = Replace(adresse, "  ", "")
                        adresse = Replace(adresse, """", "") 'cas ou adresse manquante
                        If InStr(adresse, ":", CompareMethod.Binary) Then
                            adresse = Mid(adresse, InStr(adresse, ":", CompareMethod.Binary) + 1)
                        End If
                        If loquace Then console.WriteLine("adresse :" & adresse & " " & cp & " " & ville)
                    End If

                    If InStr(item.GetAttribute("classname"), "bi-activity small") Then ' recuperation cat

                        ReDim xsp(0)
                        xsp = Split(item.InnerText, ", ")
                        nbelem = xsp.Length
                        If loquace Then console.WriteLine("nbcat:" & xsp.Length)
                        For ic = 0 To xsp.Length - 1
                            pos1 = InStr(xsp(ic), "+") - 2
                            If pos1 > 0 Then
                                xsp(ic) = Trim(Mid(xsp(ic), 1, pos1))
                            Else
                                xsp(ic) = Trim(xsp(ic))
                            End If
                            If loquace Then console.WriteLine("cat:" & xsp(ic))
                        Next
                        cat = xsp(0)
                    End If

                    If InStr(item.GetAttribute("classname"), "number-contact txt_sm") Then ' récupere les telephones

                        If InStr(item.InnerText, "Tél") Then

                            tmptel = Regex.Match(Replace(item.InnerText, " ", ""), "[0-9 ]{10}").ToString
                            tmptel = Replace(tmptel, " ", "")
                        End If

                        If InStr(item.InnerText, "obile") Then
                            mobile = Regex.Match(Replace(item.InnerText, " ", ""), "[0-9 ]{10}").ToString
                            mobile = Replace(mobile, " ", "")
                        End If

                        If InStr(item.InnerText, "ax") Then
                            fax = Regex.Match(Replace(item.InnerText, " ", ""), "[0-9 ]{10}").ToString
                            fax = Replace(fax, " ", "")
                        End If
                        If loquace Then console.WriteLine("tel:" & tmptel & " mobile:" & mobile & " fax:" & fax)
                    End If

                    If InStr(item.GetAttribute("classname").ToString, "pj-link") <> 0 And InStr(item.GetAttribute("href").ToString, "/pros/") <> 0 Then ' >>lien
                        urlpj = item.GetAttribute("href").ToString
                        If loquace Then console.WriteLine("lien:" & urlpj)
                    End If

                Next
                If (tmptel.Length > 0 And InStr(tmptel, "bloctel") = 0) And chkemails.Checked Then ' récupere le mail
                    recherche = "SELECT email FROM telsmails WHERE tel LIKE @tel AND LENGTH(email) > 5"
                    ConnectDatabase()
                    Dim cmd2 As MySqlCommand = New MySqlCommand(recherche, conn)
                    cmd2.Parameters.AddWithValue("@tel", tmptel)
                    Dim reader As MySqlDataReader
                    reader = cmd2.ExecuteReader()
                    If reader.HasRows = True Then
                        While reader.Read()
                            If InStr(reader(0).ToString, "boutique@solocal.com") = 0 Then
                                mail = reader(0).ToString
                            End If
                            Exit While
                        End While
                    Else
                        mail = ""
                    End If
                    If loquace Then Console.WriteLine("mail: " & mail & vbCrLf)
                    reader.Close()
                    DisconnectDatabase()
                    Application.DoEvents()
                End If

                social_raiso = Replace(social_raiso, "Infos économiques (SIRET, dirigeant, CA...) avec", "")
                social_raiso = Replace(social_raiso, "Infos financières et juridiques (SIRET effectif dirigeants...)", "")
                social_raiso = Replace(social_raiso, "Horaires", "")
                newdic.Add(ident, i)

                lblencours.Text = tmptel
                lblencours.Refresh()

                nbcapt += 1
                tbcompte.Text = nbcapt.ToString
                If licence Or (Not licence And nbcapt < 21) Then
                    Dim writer As New StreamWriter(mesdocs & "\collecte.txt", True, System.Text.Encoding.GetEncoding(1252))
                    Dim writer2 As New StreamWriter(mesdocs & "\collecte.csv", True, System.Text.Encoding.GetEncoding(1252))
                    Dim writersql As New StreamWriter(mesdocs & "\cap.sql", True, System.Text.Encoding.GetEncoding(1252))
                    If Val(cp) > 999 And titr.Length > 0 Then
                        For wbiii = 0 To xsp.Length - 1 ' insertion plusieurs categories
                            ' pour chaque categorie
                            If InStr(mail, "@") <> 0 Then
                                writer.WriteLine(String.Concat(titr, vbTab, adresse, vbTab, cp, vbTab, ville, vbTab, tmptel, vbTab, fax, vbTab, mobile, vbTab, mail, vbTab, urlpj, vbTab, xsp(wbiii), vbTab, social_raiso, vbTab, ident, vbTab))
                                writer2.WriteLine(String.Concat(titr, ";", adresse, ";", cp, ";", ville, ";", tmptel, ";", fax, ";", mobile, ";", mail, ";", urlpj, ";", xsp(wbiii), ";", social_raiso, ";", ident, ";"))
                                If Not IsNothing(tmptel) Then
                                    sqlins = "INSERT INTO data2 (id, nom, adresse, cp, ville, tel, fax, mobile, mail, url, cat, date, ident) VALUES ('', '" & AppState.addslashes(titr) & "', '" & AppState.addslashes(adresse) & "', '" & cp & "', '" & AppState.addslashes(ville) & "', '" & tmptel & "', '" & fax & "', '" & mobile & "', '" & AppState.addslashes(mail) & "', '" & AppState.addslashes(urlpj) & "', '" & AppState.addslashes(xsp(wbiii)) & "', '" & ladate & "', '" & AppState.addslashes(ident) & "') "
                                    sqlins &= "ON DUPLICATE KEY UPDATE nom ='" & AppState.addslashes(titr) & "', adresse='" & AppState.addslashes(adresse) & "', cp='" & cp & "', ville='" & AppState.addslashes(ville) & "', fax='" & fax & "', mobile='" & mobile & "', mail='" & AppState.addslashes(mail) & "', url='" & AppState.addslashes(urlpj) & "', data2.date='" & ladate & "', ident='" & AppState.addslashes(ident) & "';"
                                    SqlString &= sqlins
                                    writersql.WriteLine(sqlins)
                                End If
                            Else
                                writer.WriteLine(String.Concat(titr, vbTab, adresse, vbTab, cp, vbTab, ville, vbTab, tmptel, vbTab, fax, vbTab, mobile, vbTab, mail, vbTab, urlpj, vbTab, xsp(wbiii), vbTab, social_raiso, vbTab, ident, vbTab))
                                writer2.WriteLine(String.Concat(titr, ";", adresse, ";", cp, ";", ville, ";", tmptel, ";", fax, ";", mobile, ";", mail, ";", urlpj, ";", xsp(wbiii), ";", social_raiso, ";", ident, ";"))
                                If Not IsNothing(tmptel) Then
                                    'si mail vide ?
                                    sqlins = "INSERT INTO data2 (id, nom, adresse, cp, ville, tel, fax, mobile, url, cat, date, ident) VALUES ('', '" & AppState.addslashes(titr) & "', '" & AppState.addslashes(adresse) & "', '" & cp & "', '" & AppState.addslashes(ville) & "', '" & tmptel & "', '" & fax & "', '" & mobile & "', '" & AppState.addslashes(urlpj) & "', '" & AppState.addslashes(xsp(wbiii)) & "', '" & ladate & "', '" & AppState.addslashes(ident) & "') "
                                    sqlins &= "ON DUPLICATE KEY UPDATE nom ='" & AppState.addslashes(titr) & "', adresse='" & AppState.addslashes(adresse) & "', cp='" & cp & "', ville='" & AppState.addslashes(ville) & "', fax='" & fax & "', mobile='" & mobile & "', url='" & AppState.addslashes(urlpj) & "', data2.date='" & ladate & "', ident='" & AppState.addslashes(ident) & "';"
                                    SqlString &= sqlins
                                    writersql.WriteLine(sqlins)
                                End If
                            End If
                        Next
                        Console.WriteLine("sqls :" & sqlins)
                    End If

                    writer.Close()
                    writer2.Close()
                    writersql.Close()
                Else
                    For wbi = 0 To lvdept.Items.Count - 1
                        lvdept.Items.Item(wbi).Checked = False
                    Next
                    If Val(cp) > 999 And titr.Length > 0 Then
                        If cat = "..." And Not (IsNothing(lacat)) Then
                            For wbiv = 0 To UBound(lacat) - 1
                                If InStr(mail, "@") <> 0 Then
                                    If loquace Then Console.WriteLine(cat & " 2 " & mail)
                                    If Not IsNothing(tmptel) Then
                                        sqlins = "INSERT INTO data2 (id, nom, adresse, cp, ville, tel, fax, mobile, mail, url, cat, date, ident) VALUES ('', '" & AppState.addslashes(titr) & "', '" & AppState.addslashes(adresse) & "', '" & cp & "', '" & AppState.addslashes(ville) & "', '" & tmptel & "', '" & fax & "', '" & mobile & "', '" & AppState.addslashes(mail) & "', '" & AppState.addslashes(urlpj) & "', '" & AppState.addslashes(lacat(wbiv)) & "', '" & ladate & "', '" & AppState.addslashes(ident) & "') "
                                        sqlins &= "ON DUPLICATE KEY UPDATE nom ='" & AppState.addslashes(titr) & "', adresse='" & AppState.addslashes(adresse) & "', cp='" & cp & "', ville='" & AppState.addslashes(ville) & "', fax='" & fax & "', mobile='" & mobile & "', mail='" & AppState.addslashes(mail) & "', url='" & AppState.addslashes(urlpj) & "', data2.date='" & ladate & "', ident='" & AppState.addslashes(ident) & "';"
                                        SqlString &= sqlins
                                    End If
                                Else
                                    If Not IsNothing(tmptel) Then
                                        'si mail vide ?
                                        sqlins = "INSERT INTO data2 (id, nom, adresse, cp, ville, tel, fax, mobile, url, cat, date, ident) VALUES ('', '" & AppState.addslashes(titr) & "', '" & AppState.addslashes(adresse) & "', '" & cp & "', '" & AppState.addslashes(ville) & "', '" & tmptel & "', '" & fax & "', '" & mobile & "', '" & AppState.addslashes(urlpj) & "', '" & AppState.addslashes(lacat(wbiv)) & "', '" & ladate & "', '" & AppState.addslashes(ident) & "') "
                                        sqlins &= "ON DUPLICATE KEY UPDATE nom ='" & AppState.addslashes(titr) & "', adresse='" & AppState.addslashes(adresse) & "', cp='" & cp & "', ville='" & AppState.addslashes(ville) & "', fax='" & fax & "', mobile='" & mobile & "', url='" & AppState.addslashes(urlpj) & "', data2.date='" & ladate & "', ident='" & AppState.addslashes(ident) & "';"
                                        SqlString &= sqlins
                                    End If
                                End If
                            Next
                        Else
                            For wbiv = 0 To xsp.Length - 1
                                If InStr(mail, "@") <> 0 Then
                                    If loquace Then Console.WriteLine(cat & " 22 " & mail)
                                    If Not IsNothing(tmptel) Then
                                        sqlins = "INSERT INTO data2 (id, nom, adresse, cp, ville, tel, fax, mobile, mail, url, cat, date, ident) VALUES ('', '" & AppState.addslashes(titr) & "', '" & AppState.addslashes(adresse) & "', '" & cp & "', '" & AppState.addslashes(ville) & "', '" & tmptel & "', '" & fax & "', '" & mobile & "', '" & AppState.addslashes(mail) & "', '" & AppState.addslashes(urlpj) & "', '" & AppState.addslashes(xsp(wbiv)) & "', '" & ladate & "', '" & AppState.addslashes(ident) & "') "
                                        sqlins &= "ON DUPLICATE KEY UPDATE nom ='" & AppState.addslashes(titr) & "', adresse='" & AppState.addslashes(adresse) & "', cp='" & cp & "', ville='" & AppState.addslashes(ville) & "', fax='" & fax & "', mobile='" & mobile & "', mail='" & AppState.addslashes(mail) & "', url='" & AppState.addslashes(urlpj) & "', data2.date='" & ladate & "', ident='" & AppState.addslashes(ident) & "';"
                                        SqlString &= sqlins
                                    End If
                                Else
                                    If loquace Then Console.WriteLine(cat & " 23 ")
                                    If Not IsNothing(tmptel) Then
                                        'si mail vide ?
                                        sqlins = "INSERT INTO data2 (id, nom, adresse, cp, ville, tel, fax, mobile, url, cat, date, ident) VALUES ('', '" & AppState.addslashes(titr) & "', '" & AppState.addslashes(adresse) & "', '" & cp & "', '" & AppState.addslashes(ville) & "', '" & tmptel & "', '" & fax & "', '" & mobile & "', '" & AppState.addslashes(urlpj) & "', '" & AppState.addslashes(xsp(wbiv)) & "', '" & ladate & "', '" & AppState.addslashes(ident) & "') "
                                        sqlins &= "ON DUPLICATE KEY UPDATE nom ='" & AppState.addslashes(titr) & "', adresse='" & AppState.addslashes(adresse) & "', cp='" & cp & "', ville='" & AppState.addslashes(ville) & "', fax='" & fax & "', mobile='" & mobile & "', url='" & AppState.addslashes(urlpj) & "', data2.date='" & ladate & "', ident='" & AppState.addslashes(ident) & "';"
                                        SqlString &= sqlins
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
                sqlins = ""
                titr = ""
                social_raiso = ""
                urlpj = ""
                urlpe = ""
                nom = ""
                cat = ""
                ville = ""
                oldcp = cp
                cp = ""
                adresse = ""
                tel = ""
                fax = ""
                mobile = ""
                mail = ""
                siteweb = ""
                tmptel = ""
                xsp = Nothing
                ident = ""
                prenom = ""
                addind = ""
                myAdd = False
                lblencours.Text = ""
            End If
        Next

        'maintenant update db (cmd)
        ConnectDatabase()
        Err.Clear()
        If InStr(SqlString, "INSERT") > 0 Then
            With cmd
                .CommandText = SqlString
                .ExecuteNonQuery()
            End With
            If Err.Number <> 0 Then error_rapport(Reflection.MethodBase.GetCurrentMethod().Name, (Err.Number & " : " & Err.Description))
        End If
        DisconnectDatabase()
        For Each key As KeyValuePair(Of String, Integer) In newdic
            If loquace Then Console.WriteLine(key.Key & "  -  " & key.Value)
        Next
        recherche = ""
        SqlString = ""
        DeleteCookies()
        lblencours.Text = ""
        verifresults()
        delay_loaded(delai_entre_pages)
    End Sub
End Class
