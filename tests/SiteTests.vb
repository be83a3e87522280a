Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Xml.Linq
Imports Xunit

''' <summary>
''' Drives the site as a browser does, over HTTP as start.sh serves it, and sets up and reads rows
''' through the SQL Server stand-in. The tests share the database, so they stay in one class and
''' run one after another.
''' </summary>
Public Class SiteTests
    ''' <summary>
    ''' GetPage and PostBack append the page name directly to this, so it needs its trailing slash.
    ''' </summary>
    Const Site = "http://127.0.0.1:8080/"
    ''' <summary>
    ''' Reads the site's own connection string from src/Web.config, found four folders above the
    ''' test binaries, so Sql reaches the same database as the site; First throws if no add element
    ''' carries the ConStringSql key.
    ''' </summary>
    Shared ReadOnly ConString As String = XDocument.Load(Path.Combine(AppContext.BaseDirectory, "../../../../src/Web.config")).
        Descendants("add").First(Function(e) e.@key = "ConStringSql").@value
    ''' <summary>
    ''' Redirects are not followed, so AssertRedirect can see the 302 and its Location. The cookie
    ''' container carries session cookies between requests, and xUnit builds a new instance, and so
    ''' a new Browser, for every test.
    ''' </summary>
    ReadOnly Browser As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer})

    ''' <summary>Runs the statement with @p0, @p1... as parameters and returns its first row, if any.</summary>
    Private Function Sql(text As String, ParamArray values As Object()) As Object()
        ' Each call opens its own connection, so nothing is held open between statements.
        Using con As New SqlConnection(ConString), cmd As New SqlCommand(text, con)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            con.Open()
            Using reader = cmd.ExecuteReader()
                ' Callers that index the result directly rely on a row coming back, as it does for
                ' COUNT(*).
                If Not reader.Read() Then Return Nothing
                Dim row(reader.FieldCount - 1) As Object
                reader.GetValues(row)
                Return row
            End Using
        End Using
    End Function

    Private Sub AddThread(title As String, postedDate As String, status As Integer, replies As Integer)
        Sql("INSERT INTO Tbl_Discussion_Master (Posted_Date, Thread_Title, Status) VALUES (@p0, @p1, @p2)", postedDate, title, status)
        For i = 1 To replies
            ' Adds one detail row for every master row with this title, so titles must be unique
            ' within a test or each duplicate gets the reply too.
            Sql("INSERT INTO Tbl_Discussion_Detail (Thread_Id) SELECT Thread_Id FROM Tbl_Discussion_Master WHERE Thread_Title = @p0", title)
        Next
    End Sub

    Public Sub New()
        ' xUnit runs the constructor before every test, so each test starts with both tables
        ' empty.
        Sql("DELETE FROM Tbl_Discussion_Detail; DELETE FROM Tbl_Discussion_Master")
    End Sub

    Private Function GetPage(page As String) As String
        ' Result blocks until the response arrives, and GetStringAsync throws on a status that is
        ' not a success.
        Return Browser.GetStringAsync(Site & page).Result
    End Function

    ''' <summary>Posts the page's form back with its hidden fields, the given fields and the button pressed.</summary>
    Private Function PostBack(page As String, button As String, ParamArray fields As String()) As HttpResponseMessage
        ' Takes the double-underscore hidden fields, such as the view state, from a fresh GET and
        ' HTML-decodes them, so the post is accepted as a postback of that page. The pattern only
        ' matches attributes in the order type, name, id, value.
        Dim form = Regex.Matches(GetPage(page), "<input type=""hidden"" name=""(__\w+)"" id=""\w+"" value=""([^""]*)""").
            ToDictionary(Function(m) m.Groups(1).Value, Function(m) WebUtility.HtmlDecode(m.Groups(2).Value))
        ' Any non-empty value marks this button as the one pressed.
        form(button) = "x"
        ' Fields come as name and value pairs, and an odd count runs past the array's end.
        For i = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Return Browser.PostAsync(Site & page, New FormUrlEncodedContent(form)).Result
    End Function

    Private Function PostThread(button As String) As HttpResponseMessage
        ' The description spans two lines, so the stored text can be checked for its line break.
        Return PostBack("media.aspx", button, "TxtName", "Ann", "TxtEmail", "ann@example.com", "TxtLocation", "Oslo",
                        "TxtThreadTitle", "Posted thread", "TxtThreadDesc", "First line" & vbCrLf & "second line")
    End Function

    Private Shared Sub AssertRedirect(response As HttpResponseMessage, ending As String)
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Assert.EndsWith(ending, response.Headers.Location.ToString())
    End Sub

    <Fact>
    Public Sub ListShowsTheTenNewestActiveThreadsWithTheirReplies()
        For n = 1 To 10
            ' Ten active threads without replies, each posted a day later than the one before.
            AddThread("Thread " & n, "2026-01-" & n.ToString("00"), 1, 0)
        Next
        ' The newest active thread has two replies and an ampersand that must come out
        ' HTML-encoded. The inactive thread is newer still but must not be listed.
        AddThread("Q & A", "2026-01-11", 1, 2)
        AddThread("Inactive thread", "2026-01-12", 0, 0)

        Dim html = GetPage("discussionforum.aspx?msg=add")
        Assert.Contains("New Discussion Forum has been added successfully !", html)
        ' Pairs the last two cells of each table row, the title and the reply count, as in "Thread
        ' 9|0".
        Dim rows = Regex.Matches(html, "<td>([^<]*)</td><td>(\d+)</td>\s*</tr>").Select(Function(m) m.Groups(1).Value & "|" & m.Groups(2).Value).ToList()
        ' Eleven threads are active, and only the ten newest are listed, newest first, so Thread 1
        ' is cut off.
        Assert.Equal({"Q &amp; A|2", "Thread 10|0", "Thread 9|0", "Thread 8|0", "Thread 7|0", "Thread 6|0",
                      "Thread 5|0", "Thread 4|0", "Thread 3|0", "Thread 2|0"}, rows)
        Assert.DoesNotContain("No Disscussions", html)
    End Sub

    <Fact>
    Public Sub ListWithoutActiveThreadsSaysSo()
        AddThread("Inactive thread", "2026-01-12", 0, 0)

        Dim html = GetPage("discussionforum.aspx")
        Assert.Contains("No Disscussions", html)
        Assert.DoesNotContain("Inactive thread", html)
        Assert.DoesNotContain("added successfully", html)
    End Sub

    <Fact>
    Public Sub NewButtonOpensTheForm()
        AssertRedirect(PostBack("discussionforum.aspx", "btnNew"), "/media.aspx")
    End Sub

    <Fact>
    Public Sub PostingStoresTheThreadAndListsIt()
        AssertRedirect(PostThread("BtnPostMsg"), "/discussionforum.aspx?msg=add")

        ' Status comes back as Long because the stub sends integers as bigint, and Posted_Date is
        ' expected as today's date in yyyy-MM-dd text.
        Assert.Equal(New Object() {"ann@example.com", "Ann", "Oslo", 1L, DateTime.Today.ToString("yyyy-MM-dd"), "First line" & vbCrLf & "second line"},
                     Sql("SELECT Posted_By, UserName, Location, Status, Posted_Date, Thread_Description FROM Tbl_Discussion_Master WHERE Thread_Title = @p0", "Posted thread"))
        Dim html = GetPage("discussionforum.aspx?msg=add")
        Assert.Contains("<td>Posted thread</td><td>0</td>", html)
    End Sub

    <Fact>
    Public Sub PostingShowsADatabaseErrorOnTheForm()
        ' With the table renamed, the site's insert fails with SQLite's message, which the form
        ' must show with a 200 status. Finally restores the name so the later tests still find the
        ' table.
        Sql("ALTER TABLE Tbl_Discussion_Master RENAME TO Tbl_Discussion_Away")
        Try
            Dim response = PostThread("BtnPostMsg")
            Assert.Equal(HttpStatusCode.OK, response.StatusCode)
            Assert.Contains("no such table: Tbl_Discussion_Master", response.Content.ReadAsStringAsync().Result)
        Finally
            Sql("ALTER TABLE Tbl_Discussion_Away RENAME TO Tbl_Discussion_Master")
        End Try
    End Sub

    <Fact>
    Public Sub CancelReturnsToTheListAndStoresNothing()
        AssertRedirect(PostThread("Button1"), "/discussionforum.aspx")
        ' COUNT(*) arrives as a bigint, so it is compared with 0L rather than 0.
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM Tbl_Discussion_Master")(0))
    End Sub

    <Fact>
    Public Sub TopBarAndCopyrightShowOnBothPages()
        For Each page In {"discussionforum.aspx", "media.aspx"}
            Dim html = GetPage(page)
            Assert.Contains("Dallenor Discussion Forum", html)
            Assert.Contains("Copyright &copy; Dallenor", html)
        Next
    End Sub
End Class
