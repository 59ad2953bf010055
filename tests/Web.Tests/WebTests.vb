' Copies the site to a temporary folder, builds its SQLite database from schema.sql plus seeded
' rows, and starts it on a free loopback port through start.sh. Browser drives the pages with
' plain HTTP requests that keep cookies, sends the page's hidden fields back on each post, and
' reads grid rows and postback links out of the HTML with regular expressions. WebTests shares one
' running site across all its tests through IClassFixture. Each test starts from a fresh GET of
' AdvSearch.aspx, so it does not depend on another test's postback state.
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

' Starts the site with its start.sh on a loopback port, from a copy of the site with a database made from schema.sql.
Public Class HostFixture
	Implements IDisposable

	''' <summary>
	''' A GUID in the folder name keeps each fixture's copy of the site apart.
	''' </summary>
	Public ReadOnly Site As String = Path.Combine(Path.GetTempPath(), "Web.Tests." & Guid.NewGuid().ToString("N"))
	Public ReadOnly Port As Integer
	Private ReadOnly Host As Process

	Public Sub New()
		' Walks five folders up from the test output to reach the site's sources, so this depends
		' on the build output layout.
		Dim source As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../002_search/src/site"))
		' App_Data is emptied so the only database is the one built below; Run throws if any step
		' exits nonzero.
		Run("cp -r '" & source & "' '" & Site & "' && rm -rf '" & Site & "/App_Data' && mkdir '" & Site & "/App_Data'")
		' Doubled apostrophes keep O'Reilly and O'Brien intact in the SQL. The tests expect the
		' ids to follow insertion order: 1 and 2 for the two Net books, 3 for Poems, and 4 to 12
		' for Book 01 to Book 09.
		Dim rows As String = "INSERT INTO BookInfo (BookName, BookAuthor, Series, content) VALUES ('O''Reilly Basics', 'Tim O''Brien', 'Net', 'About Basic');" &
			"INSERT INTO BookInfo (BookName, BookAuthor, Series, content) VALUES ('C# Guide', 'Jones', 'Net', 'About C#');" &
			"INSERT INTO BookInfo (BookName, BookAuthor, Series, content) VALUES ('Poems', 'Lee', 'Lit', 'Verse');"
		For i As Integer = 1 To 9
			rows &= "INSERT INTO BookInfo (BookName, BookAuthor, Series, content) VALUES ('Book 0" & i & "', 'Auth', 'S', 'c');"
		Next
		File.WriteAllText(Path.Combine(Site, "App_Data/rows.sql"), rows)
		' The schema is piped ahead of the rows so that the table exists before the inserts run.
		Run("cd '" & Site & "' && cat schema.sql App_Data/rows.sql | sqlite3 App_Data/books.db")
		' Port 0 makes the system choose a free port, and that number is then handed to start.sh.
		Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
		listener.Start()
		Port = CType(listener.LocalEndpoint, IPEndPoint).Port
		listener.Stop()
		Host = Process.Start(New ProcessStartInfo("sh", Path.Combine(Site, "start.sh") & " " & Port) With {.UseShellExecute = False})
		' Polls once a second, up to 120 times, until the page answers; WebException means the
		' site is not listening yet. If it never answers, the loop just ends and the tests fail at
		' their first request.
		For i As Integer = 1 To 120
			Try
				Dim probe As New Browser(Me)
				probe.Open("AdvSearch.aspx")
				Return
			Catch ex As WebException
				Threading.Thread.Sleep(1000)
			End Try
		Next
	End Sub

	Private Sub Run(ByVal command As String)
		Dim p As Process = Process.Start(New ProcessStartInfo("sh", "-c """ & command & """") With {.UseShellExecute = False})
		p.WaitForExit()
		If p.ExitCode <> 0 Then Throw New Exception(command & " failed")
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		' Stops the host and waits for it, up to 10 seconds, before deleting the folder it runs
		' from.
		Process.Start("kill", "-TERM " & Host.Id).WaitForExit()
		Host.WaitForExit(10000)
		Directory.Delete(Site, True)
	End Sub
End Class

' Posts the forms as a browser does: the page's hidden fields (__VIEWSTATE, __EVENTVALIDATION, ...) go back with it.
Public Class Browser
	Private ReadOnly Fixture As HostFixture
	''' <summary>
	''' One container per Browser carries the session cookie from request to request.
	''' </summary>
	Private ReadOnly Cookies As New CookieContainer()
	Public Url As String
	Public Html As String

	Public Sub New(ByVal fixture As HostFixture)
		Me.Fixture = fixture
	End Sub

	''' <summary>
	''' Without fields the request is a GET; with fields it is a form-encoded POST in which only the
	''' values are escaped.
	''' </summary>
	Public Sub Open(ByVal page As String, Optional ByVal fields As Dictionary(Of String, String) = Nothing)
		Dim request As HttpWebRequest = CType(WebRequest.Create("http://127.0.0.1:" & Fixture.Port & "/" & page), HttpWebRequest)
		request.CookieContainer = Cookies
		If fields IsNot Nothing Then
			request.Method = "POST"
			request.ContentType = "application/x-www-form-urlencoded"
			Using writer As New StreamWriter(request.GetRequestStream())
				writer.Write(String.Join("&", fields.Select(Function(f) f.Key & "=" & Uri.EscapeDataString(f.Value))))
			End Using
		End If
		Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
			' Records the URL of the final response after any redirect, which is how the View test
			' detects the move to ViewList.aspx.
			Url = response.ResponseUri.PathAndQuery
			Html = New StreamReader(response.GetResponseStream()).ReadToEnd()
		End Using
	End Sub

	' Posts AdvSearch.aspx with the three boxes, the given fields (a button or __EVENTTARGET, ticked boxes) and the hidden fields.
	Public Sub Post(ByVal name As String, ByVal author As String, ByVal series As String, ParamArray ByVal more() As String)
		Dim fields As New Dictionary(Of String, String) From {{"txtBookName", name}, {"txtBookAuthor", author}, {"txtSeries", series}}
		' Expects hidden inputs rendered with their attributes in the order type, name, id, value.
		' Because these are written after the three boxes and before the extras, a pair such as
		' __EVENTTARGET in more overrides the page's empty hidden field.
		For Each m As Match In Regex.Matches(Html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]+"" value=""([^""]*)""")
			fields(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
		Next
		' more holds name and value pairs, so its length must be even.
		For i As Integer = 0 To more.Length - 1 Step 2
			fields(more(i)) = more(i + 1)
		Next
		Open("AdvSearch.aspx", fields)
	End Sub

	' The grid's rows as BookName|BookAuthor|Series|BookID.
	Public Function Rows() As String()
		' Each row is a checkbox cell followed by four text cells, and their HTML is decoded only
		' after the four are joined.
		Return Regex.Matches(Html, "<td><input id=""[^""]+"" type=""checkbox""[^>]*/></td><td>([^<]*)</td><td>([^<]*)</td><td>([^<]*)</td><td>([^<]*)</td>").Cast(Of Match)().
			Select(Function(m) WebUtility.HtmlDecode(m.Groups(1).Value & "|" & m.Groups(2).Value & "|" & m.Groups(3).Value & "|" & m.Groups(4).Value)).ToArray()
	End Function

	' The postback target of the grid's link with this text (a header or the pager's "&gt;").
	Public Function Link(ByVal text As String) As String
		' text must be given as it appears in the HTML, for example "&gt;"; when no link matches,
		' the result is an empty string.
		Return Regex.Match(Html, "__doPostBack\(&#39;([^&]+)&#39;,&#39;&#39;\)"">" & text & "</a>").Groups(1).Value
	End Function
End Class

Public Class WebTests
	Implements IClassFixture(Of HostFixture)

	Private ReadOnly Fixture As HostFixture

	Public Sub New(ByVal fixture As HostFixture)
		Me.Fixture = fixture
	End Sub

	Private Function Start() As Browser
		Dim browser As New Browser(Fixture)
		browser.Open("AdvSearch.aspx")
		Return browser
	End Function

	<Fact>
	Public Sub SearchMatchesEachFilledBoxWithQuotes()
		Dim browser As Browser = Start()
		' Only O'Reilly Basics contains 'Rei. In the next search, both the author box (Tim O'Brien
		' and Jones contain an o) and the series box must match.
		browser.Post("'Rei", "", "", "SearchBtn", "Search")
		Assert.Equal({"O'Reilly Basics|Tim O'Brien|Net|1"}, browser.Rows())
		browser.Post("", "o", "Net", "SearchBtn", "Search")
		Assert.Equal({"O'Reilly Basics|Tim O'Brien|Net|1", "C# Guide|Jones|Net|2"}, browser.Rows())
	End Sub

	<Fact>
	Public Sub ResetEmptiesTheBoxes()
		Dim browser As Browser = Start()
		browser.Post("Poems", "Lee", "Lit", "ResetBtn", "Reset")
		' After Reset, the three text boxes render with no value attribute.
		Assert.Equal(3, Regex.Matches(browser.Html, "<input type=""text"" name=""txt\w+"" id=""txt\w+"" />").Count)
	End Sub

	<Fact>
	Public Sub GridPagesAndSortsBothWays()
		Dim browser As Browser = Start()
		browser.Post("", "", "", "SearchBtn", "Search")
		' There are 12 rows and 10 per page, so page 2 holds the last two (ids 11 and 12).
		Assert.Equal(10, browser.Rows().Length)
		browser.Post("", "", "", "__EVENTTARGET", browser.Link("&gt;"))
		Assert.Equal({"Book 08|Auth|S|11", "Book 09|Auth|S|12"}, browser.Rows())
		browser.Post("", "", "", "__EVENTTARGET", browser.Link("&lt;"))
		' Sorting ascending puts Book 01 ahead of C#, O'Reilly and Poems. The second click sorts
		' descending, and page 2 then ends with Book 02 and Book 01.
		browser.Post("", "", "", "__EVENTTARGET", browser.Link("BookName"))
		Assert.Equal("Book 01|Auth|S|4", browser.Rows()(0))
		browser.Post("", "", "", "__EVENTTARGET", browser.Link("BookName"))
		Assert.Equal("Poems|Lee|Lit|3", browser.Rows()(0))
		browser.Post("", "", "", "__EVENTTARGET", browser.Link("&gt;"))
		Assert.Equal({"Book 02|Auth|S|5", "Book 01|Auth|S|4"}, browser.Rows())
		' A new search goes back to id order for the Net rows.
		browser.Post("", "", "Net", "SearchBtn", "Search")
		Assert.Equal({"O'Reilly Basics|Tim O'Brien|Net|1", "C# Guide|Jones|Net|2"}, browser.Rows())
	End Sub

	<Fact>
	Public Sub ViewShowsTheTickedBooks()
		Dim browser As Browser = Start()
		browser.Post("", "", "Net", "SearchBtn", "Search")
		' With no box ticked, View stays on AdvSearch.aspx.
		browser.Post("", "", "Net", "ViewBtn", "View")
		Assert.Equal("/AdvSearch.aspx", browser.Url)
		' ctl02 is the first grid row's checkbox and ctl03 the second, so this ticks the books
		' with ids 1 and 2. They come back joined by "_".
		Dim box As String = Regex.Match(browser.Html, "name=""(ResultGrid\$\w+\$ChckBox)""").Groups(1).Value
		browser.Post("", "", "Net", "ViewBtn", "View", box, "on", box.Replace("ctl02", "ctl03"), "on")
		Assert.Equal("/ViewList.aspx?IDList=1_2", browser.Url)
		' Each BookInfo shows four labels in this order: name, author, content and series.
		Dim labels As String() = Regex.Matches(browser.Html, "<span id=""\w+"">([^<]*)</span>").Cast(Of Match)().Select(Function(m) WebUtility.HtmlDecode(m.Groups(1).Value)).ToArray()
		Assert.Equal({"O'Reilly Basics", "Tim O'Brien", "About Basic", "Net", "C# Guide", "Jones", "About C#", "Net"}, labels)
	End Sub
End Class
