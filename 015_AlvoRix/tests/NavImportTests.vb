Imports AlvoRix.Dynamics.Nav.Actions
Imports AlvoRix.Dynamics.Nav.Models

''' <summary>
''' An OData page from NAV read into entries whose Content gives each property by name.
''' </summary>
Public Class NavImportTests

    ''' <summary>
    ''' The page has two Atom entries. The first has three distinct properties; the second repeats
    ''' No with two values, which the error test relies on.
    ''' </summary>
    Private Const Page As String =
        "<feed xml:base=""http://127.0.0.1:7048/NAV/OData/"" xmlns=""http://www.w3.org/2005/Atom"" " &
        "xmlns:d=""http://schemas.microsoft.com/ado/2007/08/dataservices"" xmlns:m=""http://schemas.microsoft.com/ado/2007/08/dataservices/metadata"">" &
        "<id>http://127.0.0.1:7048/NAV/OData/ItemList</id><title type=""text"">ItemList</title><updated>2024-03-01T10:00:00Z</updated>" &
        "<entry><id>e1</id><category term=""NAV.ItemList"" scheme=""http://schemas.microsoft.com/ado/2007/08/dataservices/scheme"" />" &
        "<link rel=""edit"" title=""ItemList"" href=""ItemList('120')"" /><title /><updated>2024-03-01T10:00:00Z</updated><author><name /></author>" &
        "<content type=""application/xml""><m:properties><d:No>120</d:No><d:Description>Kabel EKK</d:Description><d:Blocked m:type=""Edm.Boolean"">false</d:Blocked></m:properties></content></entry>" &
        "<entry><id>e2</id><category term=""NAV.ItemList"" />" &
        "<link rel=""edit"" href=""ItemList('121')"" /><title /><updated>2024-03-01T10:00:00Z</updated><author><name /></author>" &
        "<content type=""application/xml""><m:properties><d:No>121</d:No><d:No>121B</d:No></m:properties></content></entry>" &
        "</feed>"

    <Fact>
    Public Sub Entries_give_their_properties_by_name()
        ' The constructor parses the whole document; the title and entries come from the feed and
        ' entry elements.
        Dim feed As New Feed(XDocument.Parse(Page))

        Assert.Equal("ItemList", feed.Title)
        Assert.Equal(2, feed.Entries.Count)
        Dim content = feed.Entries(0).Content
        Assert.Equal("120", content("No"))
        Assert.Equal("false", content("Blocked"))
        ' Category is read from the term attribute of the entry's category element.
        Assert.Equal("NAV.ItemList", feed.Entries(0).Category)

        ' MapToImportedEntity looks up Content by property name: No becomes str_no and Description
        ' becomes str_name.
        Dim article = New NavItemList().MapToImportedEntity(content)
        Assert.Equal("120", article.str_no)
        Assert.Equal("Kabel EKK", article.str_name)

        ' Content can also be written by name, and the next read returns the new value.
        content("Description") = "Kabel EQLQ"
        Assert.Equal("Kabel EQLQ", content("Description"))
    End Sub

    <Fact>
    Public Sub A_missing_or_repeated_property_is_an_error_naming_the_key()
        Dim feed As New Feed(XDocument.Parse(Page))

        ' A name that is not present throws instead of returning Nothing, and the message names
        ' the key that was asked for.
        Dim missing = Assert.Throws(Of Exception)(Function() feed.Entries(0).Content("Unit"))
        Assert.Contains("key = Unit", missing.Message)
        ' A repeated name also throws, listing each name and value pair found.
        Dim repeated = Assert.Throws(Of Exception)(Function() feed.Entries(1).Content("No"))
        Assert.Contains("No: 121, No: 121B", repeated.Message)
    End Sub

    <Fact>
    Public Async Function A_page_is_fetched_with_its_paging_and_filter() As Task
        Using server As New LocalServer("NAV/OData/")
            Dim logged As New List(Of String)
            ' BaseUrl loses its trailing slash because the request path is built from it and the
            ' entity name, as the path asserted below shows.
            Dim reader As New Import(AddressOf logged.Add) With {.BaseUrl = server.Url.TrimEnd("/"c), .UserName = "u", .Password = "p"}

            Dim served = server.ServeOnce(200, Page)
            ' Paging and filter become $top, $skip and $filter query parameters after ItemList.
            ' The path is compared unescaped, as LocalServer returns it.
            Dim feed = Await reader.GetResources(New NavItemList(), New PaginationInfo With {.Top = 100, .Skip = 200, .Filters = "No eq '120'"})

            Assert.Equal("/NAV/OData/ItemList?$top=100&$skip=200&$filter=No eq '120'", (Await served).PathAndQuery)
            ' Properties keep document order, so index 0 is No in each entry.
            Assert.Equal({"120", "121"}, feed.Entries.Select(Function(e) e.Content.Properties(0).Value).ToArray())

            ' An error answer gives an empty page.
            served = server.ServeOnce(500, "<error><message>Fel</message></error>")
            ' An empty PaginationInfo leaves only the question mark after ItemList.
            Dim failed = Await reader.GetResources(New NavItemList(), New PaginationInfo())
            Assert.Equal("/NAV/OData/ItemList?", (Await served).PathAndQuery)
            ' A 500 answer gives an empty page instead of an exception, and the failure is logged.
            Assert.Empty(failed.Entries)
            Assert.Contains(logged, Function(l) l.StartsWith("Error in result"))

            ' The word error inside a value leaves the page whole.
            served = server.ServeOnce(200, Page.Replace("Kabel EKK", "Kabel EKK, error-free"))
            ' A 200 body whose text contains the word error still yields both entries.
            Assert.Equal(2, (Await reader.GetResources(New NavItemList(), New PaginationInfo())).Entries.Count)
            Await served
        End Using
    End Function

End Class
