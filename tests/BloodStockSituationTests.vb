Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Npgsql
Imports Xunit

''' <summary>
''' Runs against the site as ./site.sh starts it. Each test seeds rows for a hospital of its own,
''' whose user has the same code.
''' </summary>
Public Class BloodStockSituationTests

    ''' <summary>
    ''' Every request goes to this local address; the page path is used both to fetch the page and
    ''' to find it in the log entry.
    ''' </summary>
    Private Const Site As String = "http://127.0.0.1:8088"
    Private Const PagePath As String = "/BloodBank/BloodStockSituation.aspx"
    Private Shared ReadOnly SiteDir As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src"))
    ''' <summary>
    ''' Reads the first connectionString in the site's own Web.config, so seeded rows land in the
    ''' same database the site reads; this holds only while the BloodBank entry is listed first.
    ''' </summary>
    Private Shared ReadOnly ConnectionString As String = XDocument.Load(Path.Combine(SiteDir, "Web.config")).<configuration>.<connectionStrings>.<add>.@connectionString

    ''' <summary>
    ''' Adds a hospital and its user, then runs sql with @h bound to the hospital's code.
    ''' </summary>
    Private Shared Function Seed(ByVal sql As String) As String
        ' Eight hex digits of a new GUID give each test its own code, so tests never see each
        ' other's rows. The code serves as hospital code, user code and bag number prefix.
        Dim code As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' The values are positional, so they must follow each table's column order. The name built
        ' here is what the page's heading and "Entered by" line are checked against.
        Using cn As New NpgsqlConnection(ConnectionString), cmd As New NpgsqlCommand(
                "INSERT INTO hospital VALUES (@h, @h || ' Hospital', 'Ward Road'); " &
                "INSERT INTO userprofile VALUES (@h, @h || ' User', @h); " & sql, cn)
            cmd.Parameters.AddWithValue("h", code)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
        Return code
    End Function

    ''' <summary>
    ''' Signs in through the stand-in as the hospital's user, which sends the client on to the page.
    ''' </summary>
    Private Shared Function OpenPage(ByVal code As String) As String
        ' A new cookie container keeps the session cookie set at sign-in across the redirect, so
        ' the page sees the UserCode and HoCode.
        Using client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
            Return client.GetStringAsync(Site & "/Login.aspx?UserCode=" & code & "&HoCode=" & code).Result
        End Using
    End Function

    ''' <summary>
    ''' The cells of each table row, with the bold tags taken out.
    ''' </summary>
    Private Shared Function Rows(ByVal html As String) As String()()
        ' Rows are matched with Singleline so they may span lines, but cells are not, so a cell
        ' holding a line break is dropped. Row 0 is the header.
        Return Regex.Matches(html, "<tr[^>]*>(.*?)</tr>", RegexOptions.Singleline).Cast(Of Match)().
            Select(Function(r) Regex.Matches(r.Groups(1).Value, "<td[^>]*>(.*?)</td>").Cast(Of Match)().
                Select(Function(c) c.Groups(1).Value.Replace("<b>", "").Replace("</b>", "")).ToArray()).ToArray()
    End Function

    <Fact>
    Public Sub SignedInUserGetsTheStockOfTheirHospital()
        ' One bag of group 3 with two components bled 42 days ago, plus three cross-matched units:
        ' one of group 3 and two of group 1.
        Dim h As String = Seed(
            "INSERT INTO bloodstock VALUES (@h || '-1', @h, 3, 'RBC', current_date - 42, current_date + 5), " &
            "(@h || '-1', @h, 3, 'FFP', current_date - 42, current_date + 300); " &
            "INSERT INTO crossmatch VALUES (@h || '-1', @h, 3), ('X1', @h, 1), ('X2', @h, 1);")

        Dim html As String = OpenPage(h)
        Dim table As String()() = Rows(html)

        Assert.Equal({"Day", "A+", "A-", "B+", "B-", "AB+", "AB-", "O+", "O-"}, table(0))
        ' The header, days 1 to 42, then the X-Matched and Stock rows, so table(d) is day d.
        Assert.Equal(45, table.Length)
        Assert.Equal({"01st", "02nd", "03rd", "04th", "11th", "12th", "21st", "42nd"}, {1, 2, 3, 4, 11, 12, 21, 42}.Select(Function(d) table(d)(0)))
        ' Group 3 shows under B+. The bag is named once, with its components joined in name order,
        ' under day 42.
        Assert.Equal(h & "-1(FFPRBC)<br/><br/>", table(42)(3))
        ' d counts from 0, so d = 41 is day 42, and i = 2 is the B+ cell after the Day column;
        ' every other cell is empty.
        Assert.All(table.Skip(1).Take(42).SelectMany(Function(row, d) row.Skip(1).Where(Function(cell, i) d <> 41 OrElse i <> 2)), Sub(cell) Assert.Equal("<br/>", cell))
        Assert.Equal({"X-Matched", "2", "0", "1", "0", "0", "0", "0", "0"}, table(43))
        ' Stock counts components, not bags: the one bag with two components gives 2.
        Assert.Equal({"Stock", "0", "0", "2", "0", "0", "0", "0", "0"}, table(44))
        Assert.Contains("Date: " & DateTime.Now.ToString("dd/MM/yyyy"), html)
        Assert.Contains("<h2>" & h & " Hospital</h2>", html)
        Assert.Contains("Entered by: " & h & " User", html)
    End Sub

    <Fact>
    Public Sub CountsLeaveOutOtherHospitalsAndExpiredComponents()
        ' A second hospital's rows must not reach the counts for h.
        Dim other As String = Seed(
            "INSERT INTO bloodstock VALUES (@h || '-1', @h, 1, 'RBC', current_date - 42, current_date + 5); " &
            "INSERT INTO crossmatch VALUES (@h || '-1', @h, 1);")
        ' The RBC expires today and the PLT expired yesterday.
        Dim h As String = Seed(
            "INSERT INTO bloodstock VALUES (@h || '-1', @h, 1, 'RBC', current_date - 42, current_date), " &
            "(@h || '-2', @h, 1, 'PLT', current_date - 10, current_date - 1); " &
            "INSERT INTO crossmatch VALUES (@h || '-1', @h, 1);")

        Dim table As String()() = Rows(OpenPage(h))

        Assert.Equal(h & "-1(RBC)<br/><br/>", table(42)(1))
        ' 1, not 2: the other hospital's unit of the same group is left out.
        Assert.Equal("1", table(43)(1))
        ' Only the RBC is counted: expiring today still counts, while yesterday's expiry and the
        ' other hospital are left out.
        Assert.Equal("1", table(44)(1))
    End Sub

    <Fact>
    Public Sub RequestWithoutSignInIsSentToSignIn()
        ' Redirects are not followed, so the 302 itself can be checked; the fresh client has no
        ' session.
        Using client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
            Dim response As HttpResponseMessage = client.GetAsync(Site & PagePath).Result

            Assert.Equal(HttpStatusCode.Found, response.StatusCode)
            Assert.Equal("/Login.aspx", response.Headers.Location.OriginalString)
            Assert.DoesNotContain("PrintAreaDiv", response.Content.ReadAsStringAsync().Result)
        End Using
    End Sub

    <Fact>
    Public Sub UserWithNoProfileGetsAnEmptyPrintAreaAndALogEntry()
        ' With its profile row deleted, the signed-in user has no name to show.
        Dim h As String = Seed(
            "INSERT INTO bloodstock VALUES (@h || '-1', @h, 1, 'RBC', current_date - 42, current_date + 5); " &
            "DELETE FROM userprofile WHERE usercode = @h;")
        Dim logFile As String = Path.Combine(SiteDir, "App_Data", "ErrorLog.txt")
        ' The log length is taken before the request, so only what this request appends is read.
        Dim logLength As Long = If(File.Exists(logFile), New FileInfo(logFile).Length, 0)

        Dim html As String = OpenPage(h)

        Assert.Matches("id=""PrintAreaDiv""[^>]*>\s*</div>", html)
        Dim entry As String
        Using reader As New StreamReader(logFile)
            reader.BaseStream.Seek(logLength, SeekOrigin.Begin)
            entry = reader.ReadToEnd()
        End Using
        Assert.Contains("Exception Path : " & PagePath, entry)
    End Sub

End Class
