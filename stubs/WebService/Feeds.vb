' Stand-in for the YouTube and Picasa Web Albums GData feeds (Atom): answers from data/media/youtube.txt
' and data/media/picasa.txt, searching title and description for q.
Imports <xmlns="http://www.w3.org/2005/Atom">
Imports <xmlns:openSearch="http://a9.com/-/spec/opensearchrss/1.0/">
Imports <xmlns:media="http://search.yahoo.com/mrss/">
Imports <xmlns:gphoto="http://schemas.google.com/photos/2007">
Imports <xmlns:yt="http://gdata.youtube.com/schemas/2007">

Partial Module Program
    Function YouTube(a As Dictionary(Of String, String)) As Reply
        Dim q = Arg(a, "q"), hits = Catalogue("youtube", q), start = Num(a, "start-index", 1), max = Num(a, "max-results", 25)
        Return Xml(<feed>
                       <id>http://gdata.youtube.com/feeds/api/videos</id><title type="text">YouTube Videos matching query: <%= q %></title>
                       <openSearch:totalResults><%= hits.Count %></openSearch:totalResults><openSearch:startIndex><%= start %></openSearch:startIndex><openSearch:itemsPerPage><%= max %></openSearch:itemsPerPage>
                       <%= From c In hits.Skip(start - 1).Take(max) Let v = "http://www.youtube.com/v/" & c(0) & "?f=videos&app=youtube_gdata" Select
                           <entry>
                               <id>http://gdata.youtube.com/feeds/api/videos/<%= c(0) %></id><title type="text"><%= c(2) %></title>
                               <content type="application/x-shockwave-flash" src=<%= v %>/>
                               <link rel="alternate" type="text/html" href=<%= "http://www.youtube.com/watch?v=" & c(0) %>/>
                               <author><name><%= c(1) %></name><uri>http://gdata.youtube.com/feeds/api/users/<%= c(1) %></uri></author>
                               <media:group><media:title type="plain"><%= c(2) %></media:title><media:description type="plain"><%= c(3) %></media:description>
                                   <media:content url=<%= v %> type="application/x-shockwave-flash" medium="video" isDefault="true" expression="full" yt:format="5"/>
                                   <media:thumbnail url=<%= "http://i.ytimg.com/vi/" & c(0) & "/0.jpg" %> height="240" width="320"/></media:group>
                           </entry> %>
                   </feed>)
    End Function

    Function Picasa(a As Dictionary(Of String, String)) As Reply
        Dim q = Arg(a, "q"), hits = Catalogue("picasa", q), start = Num(a, "start-index", 1), max = Num(a, "max-results", 100)
        Return Xml(<feed>
                       <id>http://picasaweb.google.com/data/feed/api/all</id><title type="text">Search Results</title>
                       <openSearch:totalResults><%= hits.Count %></openSearch:totalResults><openSearch:startIndex><%= start %></openSearch:startIndex><openSearch:itemsPerPage><%= max %></openSearch:itemsPerPage>
                       <%= From c In hits.Skip(start - 1).Take(max) Let al = If(c.Length > 4, c(4), "1"), e = "user/" & c(1) & "/albumid/" & al & "/photoid/" & c(0),
                               img = "http://lh3.ggpht.com/" & c(1) & "/" & al & "/" Select
                           <entry>
                               <id>http://picasaweb.google.com/data/entry/api/<%= e %></id><title type="text"><%= c(2) %></title><summary type="text"><%= c(3) %></summary>
                               <content type="image/jpeg" src=<%= img & c(0) & ".jpg" %>/>
                               <link rel="http://schemas.google.com/g/2005#feed" type="application/atom+xml" href=<%= "http://picasaweb.google.com/data/feed/api/" & e %>/>
                               <link rel="alternate" type="text/html" href=<%= "http://picasaweb.google.com/" & c(1) & "/" & al & "#" & c(0) %>/>
                               <link rel="http://schemas.google.com/photos/2007#canonical" type="text/html" href=<%= "http://picasaweb.google.com/lh/photo/" & c(0) %>/>
                               <link rel="self" type="application/atom+xml" href=<%= "http://picasaweb.google.com/data/entry/api/" & e %>/>
                               <author><name><%= c(1) %></name><uri>http://picasaweb.google.com/<%= c(1) %></uri></author>
                               <gphoto:id><%= c(0) %></gphoto:id><gphoto:albumid><%= al %></gphoto:albumid>
                               <media:group><media:content url=<%= img & c(0) & ".jpg" %> type="image/jpeg" medium="image"/>
                                   <media:title type="plain"><%= c(2) %></media:title><media:description type="plain"><%= c(3) %></media:description>
                                   <%= From s In {72, 144, 288} Select <media:thumbnail url=<%= img & "s" & s & "/" & c(0) & ".jpg" %> width=<%= s %> height=<%= s * 3 \ 4 %>/> %></media:group>
                           </entry> %>
                   </feed>)
    End Function
End Module
