' Stand-in for the web directory (professional and residential listings) and the map page,
' for this project's runs and tests. It answers every host name on one local port and routes
' by path: home pages, professional and residential searches (paged, 10 a page), listing pages,
' the map page and a 404 page. The listings come from listings.txt beside the exe.
' Settings: ZENBENO_WEB_PORT (default 8089), ZENBENO_WEB_LISTINGS (path of the listings file).
Option Strict Off
Option Infer On

Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text

''' <summary>
''' Serves HTML pages for directory searches from a single HttpListener loop. Main loads the
''' pipe-separated listings file once into the shared Listings list and RubricIds table, then takes
''' one request at a time and aborts the response if handling throws. Handle strips the query,
''' reduces the path to a lower-case route and passes it to page builders that all wrap their markup
''' through Page. A search keeps listings of the right kind whose name or activities match the
''' keyword and whose postcode and address match the place. It can also keep only listings in the
''' checked rubrics, whose ids are given in file order from 1000001. Results are shown ten per page,
''' and the previous and next links rebuild the query with a new page value.
''' </summary>
Module Program
    Const PageSize As Integer = 10

    Class Listing
        Public Ident, Kind, Name, Street, Postcode, Town, Tel, Mobile, Fax As String
        Public Activities As String()
    End Class

    ReadOnly Listings As New List(Of Listing)
    ' Rubric label -> numeric id used by the filter checkboxes (item-activites-rubriques-<id>).
    ReadOnly RubricIds As New Dictionary(Of String, String)

    Function Main() As Integer
        Dim port = Environment.GetEnvironmentVariable("ZENBENO_WEB_PORT")
        If String.IsNullOrWhiteSpace(port) Then port = "8089"
        Dim dataFile = Environment.GetEnvironmentVariable("ZENBENO_WEB_LISTINGS")
        If String.IsNullOrWhiteSpace(dataFile) Then dataFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "listings.txt")
        If Not File.Exists(dataFile) Then
            Console.Error.WriteLine("webstub: listings file not found: " & dataFile)
            Return 1
        End If
        LoadListings(dataFile)

        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port.Trim() & "/")
        listener.Start()
        AcceptAnyHost(listener, port.Trim())
        Console.WriteLine("webstub: " & Listings.Count & " listings, listening on http://127.0.0.1:" & port.Trim() & "/")
        Do
            Dim ctx = listener.GetContext()
            Try
                Handle(ctx)
            Catch ex As Exception
                Console.Error.WriteLine("webstub: " & ex.Message)
                Try
                    ctx.Response.Abort()
                Catch
                End Try
            End Try
        Loop
    End Function

    ' Mono's HttpListener answers "400 Invalid host" when the Host header (www.pagesjaunes.fr,
    ' maps.google.com...) differs from the prefix host. A "*" prefix would bind every interface,
    ' so instead a host wildcard is attached to the socket already bound to 127.0.0.1, through
    ' Mono's internal endpoint table. Elsewhere only Host 127.0.0.1 is served.
    Sub AcceptAnyHost(listener As HttpListener, port As String)
        Try
            Const F = Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Instance
            Dim asm = GetType(HttpListener).Assembly
            Dim epl = asm.GetType("System.Net.EndPointManager").GetMethod("GetEPListener", F).Invoke(Nothing, New Object() {"127.0.0.1", CInt(port), listener, False})
            Dim prefix = Activator.CreateInstance(asm.GetType("System.Net.ListenerPrefix"), F, Nothing, New Object() {"http://*:" & port & "/"}, Nothing)
            epl.GetType().GetMethod("AddPrefix", F).Invoke(epl, New Object() {prefix, listener})
        Catch ex As Exception
            Console.Error.WriteLine("webstub: only Host 127.0.0.1 is served (" & ex.Message & ")")
        End Try
    End Sub

    Sub LoadListings(file As String)
        For Each line In IO.File.ReadAllLines(file, Encoding.UTF8)
            If line.Trim() = "" OrElse line.StartsWith("#") Then Continue For
            Dim f = line.Split("|"c)
            If f.Length < 10 Then Continue For
            Dim l As New Listing With {.Ident = f(0).Trim(), .Kind = f(1).Trim(), .Name = f(2).Trim(), .Street = f(3).Trim(),
                .Postcode = f(4).Trim(), .Town = f(5).Trim(), .Tel = f(7).Trim(), .Mobile = f(8).Trim(), .Fax = f(9).Trim()}
            l.Activities = f(6).Split({","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(a) a.Trim()).ToArray()
            For Each a In l.Activities
                If Not RubricIds.ContainsKey(a) Then RubricIds(a) = (1000001 + RubricIds.Count).ToString()
            Next
            Listings.Add(l)
        Next
    End Sub

    ' ---- request handling -------------------------------------------------------------------

    Sub Handle(ctx As HttpListenerContext)
        Dim raw = ctx.Request.RawUrl
        Dim q = ""
        Dim p = raw
        Dim qm = raw.IndexOf("?"c)
        If qm >= 0 Then q = raw.Substring(qm + 1) : p = raw.Substring(0, qm)
        ' A full URL in the request line (proxy style) is reduced to its path.
        If p.StartsWith("http://") OrElse p.StartsWith("https://") Then
            Dim s = p.IndexOf("/"c, p.IndexOf("//") + 2)
            p = If(s >= 0, p.Substring(s), "/")
        End If
        Dim route = Decode(p).TrimEnd("/"c).ToLowerInvariant()
        Dim host = If(ctx.Request.Headers("Host"), "").ToLowerInvariant()
        Dim args = ParseQuery(q)
        Dim status = 200
        Dim html As String

        If route.StartsWith("/maps") OrElse (route = "" AndAlso host.Contains("google")) Then
            html = MapPage(Arg(args, "q"))
        ElseIf route = "" Then
            html = HomePage(False)
        ElseIf route = "/pagesblanches" Then
            html = HomePage(True)
        ElseIf route = "/annuaire/chercherlespros" Then
            html = SearchPage(False, args, q)
        ElseIf route = "/pagesblanches/recherche" Then
            html = SearchPage(True, args, q)
        ElseIf route.StartsWith("/pros/") Then
            Dim id = If(route = "/pros/detail", Arg(args, "bloc_id"), route.Substring(6))
            Dim l = Listings.FirstOrDefault(Function(x) x.Ident = id.Trim())
            If l Is Nothing Then status = 404 : html = NotFoundPage() Else html = ListingPage(l)
        Else
            status = 404
            html = NotFoundPage()
        End If

        Console.WriteLine(status & " " & host & " " & raw)
        Dim body = New UTF8Encoding(False).GetBytes(html)
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = "text/html; charset=utf-8"
        ctx.Response.ContentLength64 = body.Length
        ctx.Response.OutputStream.Write(body, 0, body.Length)
        ctx.Response.OutputStream.Close()
    End Sub

    ' Query parameters in order (a key such as filtres[RUBRIQUES][] may repeat).
    Function ParseQuery(q As String) As List(Of KeyValuePair(Of String, String))
        Dim res As New List(Of KeyValuePair(Of String, String))
        For Each part In q.Split("&"c)
            If part = "" Then Continue For
            Dim eq = part.IndexOf("="c)
            Dim k = If(eq >= 0, part.Substring(0, eq), part)
            Dim v = If(eq >= 0, part.Substring(eq + 1), "")
            res.Add(New KeyValuePair(Of String, String)(Decode(k), Decode(v)))
        Next
        Return res
    End Function

    Function Arg(args As List(Of KeyValuePair(Of String, String)), key As String) As String
        For Each kv In args
            If String.Equals(kv.Key, key, StringComparison.OrdinalIgnoreCase) Then Return kv.Value
        Next
        Return ""
    End Function

    ' Percent-decoding with '+' as space; UTF-8 when valid, otherwise Latin-1 (old browsers).
    Function Decode(s As String) As String
        Dim bytes As New List(Of Byte)
        Dim i = 0
        While i < s.Length
            Dim c = s(i)
            If c = "+"c Then
                bytes.Add(32)
            ElseIf c = "%"c AndAlso i + 2 < s.Length AndAlso Uri.IsHexDigit(s(i + 1)) AndAlso Uri.IsHexDigit(s(i + 2)) Then
                bytes.Add(Convert.ToByte(s.Substring(i + 1, 2), 16))
                i += 2
            Else
                bytes.AddRange(Encoding.UTF8.GetBytes(c.ToString()))
            End If
            i += 1
        End While
        Try
            Return New UTF8Encoding(False, True).GetString(bytes.ToArray())
        Catch ex As DecoderFallbackException
            Return Encoding.GetEncoding(28591).GetString(bytes.ToArray())
        End Try
    End Function

    ' ---- matching ----------------------------------------------------------------------------

    ' Lower case, accents removed, every other sign turned into a space.
    Function Norm(s As String) As String
        Dim sb As New StringBuilder()
        For Each c In If(s, "").ToLowerInvariant().Replace("œ", "oe").Replace("æ", "ae").Normalize(NormalizationForm.FormD)
            If CharUnicodeInfo.GetUnicodeCategory(c) = UnicodeCategory.NonSpacingMark Then Continue For
            sb.Append(If(Char.IsLetterOrDigit(c), c, " "c))
        Next
        Return " " & String.Join(" ", sb.ToString().Split({" "c}, StringSplitOptions.RemoveEmptyEntries)) & " "
    End Function

    Function Words(s As String) As String()
        Return Norm(s).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ' Every keyword (plural "s" dropped) must appear in the name or the activities.
    Function MatchesKeyword(l As Listing, what As String, nameOnly As Boolean) As Boolean
        Dim hay = Norm(l.Name & If(nameOnly, "", " " & String.Join(" ", l.Activities)))
        For Each w In Words(what)
            If w.Length < 2 Then Continue For
            Dim stem = If(w.Length > 3 AndAlso w.EndsWith("s"), w.Substring(0, w.Length - 1), w)
            If Not hay.Contains(stem) Then Return False
        Next
        Return True
    End Function

    ' "ou" holds a department (33, 2A, 971), a postcode (75012, 98000), possibly with street or
    ' town words ("12 rue X, 33000", "rue X 33000", "33000 rue X") or only a town name.
    Function MatchesPlace(l As Listing, where As String) As Boolean
        Dim toks = Words(where)
        Dim code = toks.FirstOrDefault(Function(t) t.Length = 5 AndAlso t.All(AddressOf Char.IsDigit))
        If code Is Nothing Then code = toks.FirstOrDefault(Function(t) System.Text.RegularExpressions.Regex.IsMatch(t, "^(97[0-9]|2a|2b|[0-9]{2})$"))
        If code IsNot Nothing Then
            Dim prefix = If(code = "2a" OrElse code = "2b", "20", code)
            If Not l.Postcode.StartsWith(prefix) Then Return False
        End If
        Dim hay = Norm(l.Street & " " & l.Town)
        For Each w In toks
            If w = code OrElse w.All(AddressOf Char.IsDigit) OrElse w.Length < 2 Then Continue For
            If Not hay.Contains(" " & w) Then Return False
        Next
        Return True
    End Function

    ' ---- pages -------------------------------------------------------------------------------

    Function H(s As String) As String
        Return If(s, "").Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;")
    End Function

    Function Page(title As String, body As String) As String
        Return "<!DOCTYPE html>" & vbLf & "<html lang=""fr""><head><meta charset=""utf-8"">" &
            "<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><title>" & H(title) & "</title></head>" & vbLf &
            "<body>" & vbLf & body & vbLf & "</body></html>" & vbLf
    End Function

    Function HomePage(whitePages As Boolean) As String
        Dim title = If(whitePages, "Pages Blanches - annuaire des particuliers", "Pages Jaunes - annuaire des professionnels")
        Return Page(title, "<h1>" & H(title) & "</h1>" & vbLf & SearchForm(whitePages))
    End Function

    ' The search bar, first form of the home page and of every results page (Forms(0)).
    Function SearchForm(whitePages As Boolean) As String
        Dim action = If(whitePages, "/pagesblanches/recherche", "/annuaire/chercherlespros")
        Dim quoi = If(whitePages, "Nom, prénom", "Activité, nom, marque...")
        Return "<form id=""form-recherche"" method=""get"" action=""" & action & """>" & vbLf &
            "<label for=""quoiqui"">" & H(quoi) & "</label> <input type=""text"" id=""quoiqui"" name=""quoiqui"" value="""">" & vbLf &
            "<label for=""ou"">Où ?</label> <input type=""text"" id=""ou"" name=""ou"" value="""">" & vbLf &
            "<input type=""hidden"" name=""carte"" value=""0"">" & vbLf &
            "<button type=""submit"" id=""btn-rechercher"">Trouver</button>" & vbLf & "</form>" & vbLf &
            "<p><a href=""/"">Professionnels</a> | <a href=""/pagesblanches"">Particuliers</a></p>"
    End Function

    Function SearchPage(whitePages As Boolean, args As List(Of KeyValuePair(Of String, String)), rawQuery As String) As String
        Dim what = Arg(args, "quoiqui")
        Dim where = Arg(args, "ou")
        Dim filters = args.Where(Function(kv) kv.Key.StartsWith("filtres", StringComparison.OrdinalIgnoreCase)).Select(Function(kv) kv.Value.Trim()).ToList()
        Dim found = Listings.Where(Function(l) l.Kind = If(whitePages, "part", "pro") AndAlso MatchesKeyword(l, what, whitePages) AndAlso MatchesPlace(l, where)).ToList()
        If Not whitePages AndAlso filters.Count > 0 Then
            found = found.Where(Function(l) l.Activities.Any(Function(a) filters.Contains(RubricIds(a)))).ToList()
        End If
        Dim title = If(whitePages, "Pages Blanches", "Pages Jaunes") & " : " & Trim(what & " " & where)
        If found.Count = 0 Then
            Return Page(title, SearchForm(whitePages) & vbLf & "<h1>" & H(title) & "</h1>" & vbLf &
                "<div class=""no-response""><p>Oups ! Votre recherche « " & H(Trim(what & " " & where)) & " » est introuvable.</p>" &
                "<p>Vérifiez l'orthographe ou élargissez la zone de recherche.</p></div>" & vbLf &
                "<p><span id=""SEL-nbresultat"">0</span> résultat</p>" & vbLf & "<p><span id=""SEL-compteur"">Page 1 / 1</span></p>")
        End If

        Dim pages = (found.Count + PageSize - 1) \ PageSize
        Dim n = 1
        Integer.TryParse(Arg(args, "page"), n)
        n = Math.Max(1, Math.Min(n, pages))
        Dim sb As New StringBuilder(SearchForm(whitePages) & vbLf)
        sb.Append("<h1>" & H(title) & "</h1>" & vbLf)
        sb.Append("<p class=""nb-resultats""><span id=""SEL-nbresultat"">" & found.Count & "</span> résultats</p>" & vbLf)
        If Not whitePages Then
            ' Rubric filter checkboxes, one per activity present in the whole result set.
            sb.Append("<div class=""filtres"">" & vbLf)
            For Each a In found.SelectMany(Function(l) l.Activities).Distinct().OrderBy(Function(x) x)
                Dim id = RubricIds(a)
                Dim cnt = found.Where(Function(l) l.Activities.Contains(a)).Count()
                sb.Append("<label class=""pj-lb checkbox rubrique"" title=""" & H(a) & """><input type=""checkbox"" id=""item-activites-rubriques-" & id &
                          """ name=""filtres[RUBRIQUES][]"" value=""" & id & """" & If(filters.Contains(id), " checked", "") & ">" & H(a) & " (" & cnt & ")</label>" & vbLf)
            Next
            sb.Append("</div>" & vbLf)
        End If
        sb.Append("<ul class=""bi-list"">" & vbLf)
        For Each l In found.Skip((n - 1) * PageSize).Take(PageSize)
            sb.Append(ListingItem(l, whitePages))
        Next
        sb.Append("</ul>" & vbLf & "<div class=""pagination"">")
        Dim others = String.Join("&", rawQuery.Split("&"c).Where(Function(s) s <> "" AndAlso Not s.StartsWith("page=", StringComparison.OrdinalIgnoreCase)))
        Dim basePath = If(whitePages, "/pagesblanches/recherche?", "/annuaire/chercherlespros?") & others & If(others = "", "", "&")
        If n > 1 Then sb.Append("<a id=""pagination-prev"" class=""link"" href=""" & H(basePath & "page=" & (n - 1)) & """>Précédent</a> ")
        sb.Append("<span id=""SEL-compteur"">Page " & n & " / " & pages & "</span>")
        If n < pages Then sb.Append(" <a id=""pagination-next"" class=""link"" href=""" & H(basePath & "page=" & (n + 1)) & """>Suivant</a>")
        sb.Append("</div>")
        Return Page(title, sb.ToString())
    End Function

    ' One result: link with the name first (so the ident is known before the phones), then the
    ' hidden ident holder, address, activities and one element per phone number.
    Function ListingItem(l As Listing, whitePages As Boolean) As String
        Dim telClass = If(whitePages, "tel-zone noTrad", "number-contact txt_sm")
        Dim sb As New StringBuilder()
        sb.Append("<li class=""bi bi-generic " & If(whitePages, "bi-part", "bi-pro") & """ id=""bi-" & l.Ident & """>" & vbLf)
        sb.Append("  <a class=""bi-denomination pj-link"" href=""/pros/" & l.Ident & """><h3>" & H(l.Name) & "</h3></a>" & vbLf)
        sb.Append("  <div class=""bi-fantomas hidden"" id=""bi-fantomas-" & l.Ident & """></div>" & vbLf)
        sb.Append("  <div class=""bi-address small"">" & H(l.Street & ", " & l.Postcode & " " & l.Town) & "</div>" & vbLf)
        If l.Activities.Length > 0 Then sb.Append("  <div class=""bi-activity small"">" & H(String.Join(", ", l.Activities)) & "</div>" & vbLf)
        sb.Append("  <div class=""bi-contact"">" & vbLf)
        For Each t In {Tuple.Create("Tél", l.Tel), Tuple.Create("Mobile", l.Mobile), Tuple.Create("Fax", l.Fax)}
            If t.Item2 <> "" Then sb.Append("    <div class=""" & telClass & """><span class=""label"">" & t.Item1 & " : </span><span class=""coord-numero"">" & H(t.Item2) & "</span></div>" & vbLf)
        Next
        sb.Append("  </div>" & vbLf & "</li>" & vbLf)
        Return sb.ToString()
    End Function

    Function ListingPage(l As Listing) As String
        Dim sb As New StringBuilder()
        sb.Append("<div class=""fiche"" id=""fiche-" & l.Ident & """>" & vbLf & "<h1 class=""denom"">" & H(l.Name) & "</h1>" & vbLf)
        sb.Append("<p class=""address"">" & H(l.Street & ", " & l.Postcode & " " & l.Town) & "</p>" & vbLf)
        If l.Activities.Length > 0 Then sb.Append("<p class=""activite"">" & H(String.Join(", ", l.Activities)) & "</p>" & vbLf)
        If l.Tel <> "" Then sb.Append("<p class=""tel"">Tél : " & H(l.Tel) & "</p>" & vbLf)
        If l.Mobile <> "" Then sb.Append("<p class=""mobile"">Mobile : " & H(l.Mobile) & "</p>" & vbLf)
        If l.Fax <> "" Then sb.Append("<p class=""fax"">Fax : " & H(l.Fax) & "</p>" & vbLf)
        sb.Append("</div>")
        Return Page(l.Name, sb.ToString())
    End Function

    Function MapPage(q As String) As String
        Dim body = "<h1>Plan</h1>" & vbLf
        If Trim(q) = "" Then
            body &= "<p id=""map-query"">Saisissez une adresse.</p>"
        Else
            body &= "<p id=""map-query"">Adresse recherchée : <strong>" & H(Trim(q)) & "</strong></p>" & vbLf &
                "<div id=""map"" style=""width:600px;height:400px;border:1px solid #999"">Carte : " & H(Trim(q)) & "</div>"
        End If
        Return Page("Plan - " & Trim(q), body)
    End Function

    Function NotFoundPage() As String
        Return Page("Erreur 404", "<h1>Erreur 404</h1>" & vbLf & "<p>Cette page n'existe pas.</p>")
    End Function
End Module
