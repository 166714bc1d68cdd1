' The module's jobs through the stand-in site. Each test's module id is also its user's id.
<TestFixture>
Public Class CatShortlistTests

    Private site As String
    Private host As Process
    Private url As String
    Private Const Plain = "DesktopModules/Welnovel/DMX/Addons/CatShortlist/Plain.ascx"

    <OneTimeSetUp>
    Public Sub StartSite()
        ' The site folder lies two levels above the test binaries.
        site = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "../../stubs/site/"))
        ' Removing the database keeps rows from an earlier run out of this one. Within a run, each
        ' test keeps apart from the others only by using its own module ids.
        File.Delete(site & "App_Data/Site.db")
        ' This template inherits the same control class and holds a dgFiles grid. It gives the
        ' settings dropdown and the ControlToLoad tests a second template besides
        ' CatShortlist.ascx.
        File.WriteAllText(site & Plain, "<%@ Control Language=""C#"" AutoEventWireup=""false"" Inherits=""Welnovel.DNN.Modules.DMX.CatShortlist.CatShortlist"" %>Plain template<asp:DataGrid id=""dgFiles"" runat=""server"" />")
        ' Binding to port 0 lets the system pick a free port. The listener is stopped at once so
        ' the host can bind that port.
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        host = Process.Start(New ProcessStartInfo("mono", """" & site & "bin/Host.exe"" " & port) With {.UseShellExecute = False})
        url = "http://127.0.0.1:" & port & "/Default.aspx?"
        ' This polls up to 100 times, 300 ms apart (about 30 seconds), until the site answers. A
        ' WebException means the host is not listening yet.
        For attempt = 1 To 100
            Try
                Fetch("mid=0")
                Exit For
            Catch ex As WebException
                Threading.Thread.Sleep(300)
            End Try
        Next
    End Sub

    <OneTimeTearDown>
    Public Sub StopSite()
        host.Kill()
        ' This removes the template written in StartSite so it does not remain in the site folder.
        File.Delete(site & Plain)
    End Sub

    ''' <summary>
    ''' With no form this sends a GET, otherwise an url-encoded POST. Accept-Language sets the
    ''' locale that the list compares with Documents.Locale.
    ''' </summary>
    Private Function Fetch(query As String, Optional form As String = Nothing, Optional language As String = "en-US") As String
        Using client As New WebClient()
            client.Headers("Accept-Language") = language
            If form Is Nothing Then Return client.DownloadString(url & query)
            client.Headers("Content-Type") = "application/x-www-form-urlencoded"
            Return client.UploadString(url & query, form)
        End Using
    End Function

    ' Posts the page back with its hidden fields and the given names and values.
    Private Function PostBack(query As String, page As String, ParamArray fields As String()) As String
        Dim form As New Dictionary(Of String, String)
        ' This collects the page's hidden fields, such as __VIEWSTATE, and HTML-decodes their
        ' values so the postback carries them back unchanged. The pattern only matches inputs
        ' whose attributes come in the order name, id, value.
        For Each field As Match In Regex.Matches(page, "name=""(__\w+)"" id=""\w+"" value=""([^""]*)""")
            form(field.Groups(1).Value) = WebUtility.HtmlDecode(field.Groups(2).Value)
        Next
        ' The fields alternate name and value. A given name overwrites a hidden field of the same
        ' name, such as __EVENTTARGET.
        For i = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Return Fetch(query, String.Join("&", form.Select(Function(f) Uri.EscapeDataString(f.Key) & "=" & Uri.EscapeDataString(f.Value))))
    End Function

    Private Function Update(moduleId As Integer, ParamArray fields As String()) As String
        Dim query = "ctl=Settings&mid=" & moduleId & "&userid=" & moduleId
        ' Every update also posts CatShortlist.ascx as the template and the cmdUpdate button, so
        ' the post counts as an Update click.
        Return PostBack(query, Fetch(query), fields.Concat({"ctl00$ddControlToLoad", "CatShortlist.ascx", "cmdUpdate", "Update"}).ToArray())
    End Function

    Private Sub Execute(sql As String, ParamArray values As Object())
        ' This writes to the same SQLite file the site reads, so rows added here show on the next
        ' request.
        Using connection As New SqliteConnection("Data Source=" & site & "App_Data/Site.db"), command = connection.CreateCommand()
            connection.Open()
            command.CommandText = sql
            For i = 0 To values.Length - 1
                ' Values bind by position as @p0, @p1 and so on.
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            command.ExecuteNonQuery()
        End Using
    End Sub

    ' A module that lists its user's documents in the request's locale.
    Private Sub NewModule(moduleId As Integer, ParamArray settings As String())
        ' The default BaseSQL goes first, so a BaseSQL given in settings is written after it and
        ' replaces it. Module 310 relies on this.
        settings = {"BaseSQL", "SELECT * FROM Documents WHERE Locale = @Locale AND OwnerID = @UserId"}.Concat(settings).ToArray()
        For i = 0 To settings.Length - 1 Step 2
            Execute("INSERT OR REPLACE INTO ModuleSettings VALUES (@p0, @p1, @p2)", moduleId, settings(i), settings(i + 1))
        Next
    End Sub

    Private Sub AddDocument(owner As Integer, title As String, Optional locale As String = "en-US", Optional deleted As Boolean = False, Optional approved As Boolean = True, Optional collection As Boolean = False)
        Execute("INSERT INTO Documents (Title, Remarks, Locale, OwnerID, Deleted, IsApproved, IsCollection) VALUES (@p0, 'Remark', @p1, @p2, @p3, @p4, @p5)", title, locale, owner, deleted, approved, collection)
    End Sub

    Private Function List(moduleId As Integer, Optional query As String = "", Optional language As String = "en-US") As String
        Return Fetch("mid=" & moduleId & "&userid=" & moduleId & query, language:=language)
    End Function

    Private Shared Function Titles(page As String) As String
        ' This takes the text of each cell that precedes a Remarks div, in page order, joined by
        ' commas. It returns an empty string when there is none.
        Return String.Join(",", Regex.Matches(page, "<td>([^<]*)<div class=""Remarks""").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
    End Function

    <Test>
    Public Sub TheListShowsTheUsersApprovedDocumentsInTheRequestsLocaleSorted()
        NewModule(301, "Sort", "Title DESC")
        AddDocument(301, "Alpha", "de-DE")
        AddDocument(301, "Beta", "de-DE")
        AddDocument(301, "Deleted", "de-DE", deleted:=True)
        AddDocument(301, "Unapproved", "de-DE", approved:=False)
        AddDocument(301, "Collection", "de-DE", collection:=True)
        AddDocument(301, "English")
        AddDocument(1, "Administration", "de-DE")
        ' Only Alpha and Beta pass the filters, and Title DESC orders them Beta before Alpha.
        Assert.AreEqual("Beta,Alpha", Titles(List(301, language:="de-DE")))
        ' With superuser=true the list shows user 1's documents instead of the module user's.
        Assert.AreEqual("Administration", Titles(List(301, "&superuser=true", "de-DE")))
    End Sub

    <Test>
    Public Sub APagerClickShowsThatPage()
        NewModule(302, "PageSize", "1")
        AddDocument(302, "Alpha")
        AddDocument(302, "Beta")
        Dim page = List(302)
        Assert.AreEqual("Alpha", Titles(page))
        ' This finds the postback target of the pager link labelled 2; &#39; is the encoded quote.
        Dim target = Regex.Match(page, "__doPostBack\(&#39;(\S+?)&#39;,&#39;&#39;\)"">2<").Groups(1).Value
        Assert.AreEqual("Beta", Titles(PostBack("mid=302&userid=302", page, "__EVENTTARGET", target)))
    End Sub

    <Test>
    Public Sub TheSettingsShowTheStoredValuesAndListTheTemplates()
        NewModule(303, "PageSize", "7", "Sort", "Remarks", "ShowRemarks", "True", "ServeBootstrap", "True", "ControlToLoad", "Plain.ascx")
        Dim page = Fetch("ctl=Settings&mid=303")
        ' Each fragment relies on the attribute order of the rendered markup.
        For Each shown In {"value=""7"" name=""ctl00$txtPageSize", "value=""Remarks"" name=""ctl00$txtSort", "chkShowRemarks"" checked", "chkServeBootstrap"" checked", "selected"" value=""Plain.ascx", "value=""CatShortlist.ascx"}
            StringAssert.Contains(shown, page)
        Next
        ' The template dropdown leaves out Dispatch.ascx and Settings.ascx.
        Assert.That(page, Does.Not.Contain("Dispatch.ascx").And.Not.Contain("Settings.ascx"))
    End Sub

    <Test>
    Public Sub AnUpdateStoresValidSettingsAndTheListShowsThemAtOnce()
        NewModule(304)
        AddDocument(304, "Alpha")
        AddDocument(304, "Beta")
        AddDocument(304, "Gamma")
        Assert.AreEqual("Alpha,Beta,Gamma", Titles(List(304)))
        Update(304, "ctl00$txtPageSize", "", "ctl00$txtSort", "Title DESC")
        ' The order stays ascending, so the Title DESC posted alongside the empty page size was
        ' not stored either.
        Assert.AreEqual("Alpha,Beta,Gamma", Titles(List(304)), "an empty page size stores nothing")
        Dim page = Update(304, "ctl00$txtPageSize", "2", "ctl00$txtSort", "Title DESC", "ctl00$chkShowRemarks", "on")
        ' The update's own response already lists with the new settings: page size 2 under Title
        ' DESC shows Gamma,Beta of the three documents.
        Assert.AreEqual("Gamma,Beta", Titles(page))
        ' With ShowRemarks checked, the remarks render as display:block.
        StringAssert.Contains("display:block", page)
    End Sub

    <Test>
    Public Sub TheTemplateThatControlToLoadNamesIsLoaded()
        NewModule(305, "ControlToLoad", "Plain.ascx")
        StringAssert.Contains("Plain template", List(305))
    End Sub

    <Test>
    Public Sub TheListFallsBackToTitleShowsAllRowsWithoutPagingAndHidesWhatIsEmpty()
        NewModule(306, "Sort", "NoSuchColumn")
        AddDocument(306, "Beta")
        AddDocument(306, "Alpha")
        Dim page = List(306)
        ' Beta was added before Alpha, yet Alpha comes first, so the unknown column falls back to
        ' Title ascending. Remarks stay hidden by default.
        Assert.AreEqual("Alpha,Beta", Titles(page))
        Assert.That(page, Does.Contain("display:none").And.Not.Contain("display:block"))
        NewModule(307, "PageSize", "0")
        For i = 10 To 20
            AddDocument(307, "Document " & i)
        Next
        ' A page size of 0 disables paging, so all 11 documents (10 through 20) appear on one
        ' page.
        Assert.AreEqual(11, Titles(List(307)).Split(","c).Length)
        NewModule(308)
        ' A module with no documents renders no grid.
        StringAssert.DoesNotContain("dgFiles", List(308))
    End Sub

    <Test>
    Public Sub AModuleThatFailsToLoadShowsTheModuleLoadError()
        NewModule(310, "BaseSQL", "SELECT nonsense")
        StringAssert.Contains("the module failed to load", List(310))
        NewModule(311, "PageSize", "x")
        ' A non-numeric page size also makes the settings page fail to load.
        StringAssert.Contains("the module failed to load", Fetch("ctl=Settings&mid=311"))
    End Sub

End Class
