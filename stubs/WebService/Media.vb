' Stand-in for the Vimeo, Veoh, Blip.tv and SoundCloud search APIs: answers from data/media/<service>.txt
' (tab-separated: id, author, title, description[, album]), searching title and description.
Imports System.IO
Imports System.Text.RegularExpressions

Partial Module Program
    Function Catalogue(name As String, Optional q As String = Nothing) As List(Of String())
        Dim f = Path.Combine(DataDir, "media", name & ".txt")
        If Not File.Exists(f) Then Return New List(Of String())
        Dim terms = If(q, "").Replace("""", " ").ToLowerInvariant().Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        Return File.ReadAllLines(f).Where(Function(l) l.Trim() <> "" AndAlso Not l.StartsWith("#")).Select(Function(l) l.Split(ControlChars.Tab)).
            Where(Function(c) c.Length >= 4 AndAlso (q Is Nothing OrElse (terms.Length > 0 AndAlso terms.All(Function(t) (c(2) & " " & c(3)).ToLowerInvariant().Contains(t))))).ToList()
    End Function

    Function Slug(s As String) As String
        Return Regex.Replace(s.ToLowerInvariant(), "[^a-z0-9]+", "-").Trim("-"c)
    End Function

    Function Vimeo(a As Dictionary(Of String, String)) As Reply
        If Arg(a, "method") <> "vimeo.videos.search" Then Return Xml(<rsp stat="fail"><err code="3" msg="Invalid method"/></rsp>)
        Dim hits = Catalogue("vimeo", Arg(a, "query")), per = Num(a, "per_page", 50), page = Num(a, "page", 1)
        Dim shown = hits.Skip((page - 1) * per).Take(per).ToList()
        Return Xml(<rsp stat="ok"><videos on_this_page=<%= shown.Count %> page=<%= page %> perpage=<%= per %> total=<%= hits.Count %>>
                       <%= From c In shown Select <video id=<%= c(0) %> owner=<%= c(1) %> title=<%= c(2) %> privacy="anybody"/> %>
                   </videos></rsp>)
    End Function

    Function Veoh(a As Dictionary(Of String, String)) As Reply
        If Arg(a, "method") <> "veoh.search.video" Then Return Xml(<rsp stat="fail"><errorList><error errorMessage="Unknown method"/></errorList></rsp>)
        Dim hits = Catalogue("veoh", Arg(a, "userQuery")), max = Num(a, "maxResults", 10), offset = Num(a, "offset", 0)
        Return Xml(<rsp stat="ok"><videoList offset=<%= offset %> items=<%= max %> numItems=<%= hits.Count %>>
                       <%= From c In hits.Skip(offset).Take(max) Select <video permalinkId=<%= c(0) %> username=<%= c(1) %> title=<%= c(2) %> description=<%= c(3) %>/> %>
                   </videoList></rsp>)
    End Function

    Function BlipSearch(a As Dictionary(Of String, String)) As Reply
        Return Xml(<response><status>OK</status><payload>
                       <%= From c In Catalogue("bliptv", Arg(a, "search")) Select <asset><item_id><%= c(0) %></item_id><item_type>file</item_type><title><%= c(2) %></title><description><%= c(3) %></description><created_by><login><%= c(1) %></login></created_by></asset> %>
                   </payload></response>)
    End Function

    Function Js(s As String) As String
        Return """" & s.Replace("\", "\\").Replace("""", "\""") & """"
    End Function

    Function BlipEmbed(a As Dictionary(Of String, String)) As Reply
        Dim id = Regex.Match(Arg(a, "url"), "/file/(\w+)").Groups(1).Value
        Dim c = Catalogue("bliptv").FirstOrDefault(Function(x) x(0) = id)
        If c Is Nothing Then Return New Reply With {.Code = 404}
        Dim html = "<embed src=""http://blip.tv/play/" & c(0) & """ type=""application/x-shockwave-flash"" width=""480"" height=""300"" allowscriptaccess=""always"" allowfullscreen=""true""></embed>"
        Return Text("{""type"":""video"",""version"":""1.0"",""provider_name"":""blip.tv"",""title"":" & Js(c(2)) & ",""author_name"":" & Js(c(1)) &
                    ",""width"":480,""height"":300,""html"":" & Js(html) & "}", "application/json; charset=utf-8")
    End Function

    Function SoundCloud(a As Dictionary(Of String, String)) As Reply
        Dim hits = Catalogue("soundcloud", Arg(a, "q")).Skip(Num(a, "offset", 0)).Take(Num(a, "limit", 50))
        Return Xml(<tracks type="array">
                       <%= From c In hits Select <track><id type="integer"><%= c(0) %></id><title><%= c(2) %></title><description><%= c(3) %></description>
                                                     <permalink><%= Slug(c(2)) %></permalink><permalink-url>http://soundcloud.com/<%= Slug(c(1)) %>/<%= Slug(c(2)) %></permalink-url>
                                                     <streamable type="boolean">true</streamable><user><username><%= c(1) %></username><permalink><%= Slug(c(1)) %></permalink></user></track> %>
                   </tracks>)
    End Function
End Module
