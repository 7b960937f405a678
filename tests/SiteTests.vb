Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite
Imports Xunit

' Talks over HTTP, as a browser would, to the site that `./start test` runs.
Public Class SiteTests
    ''' <summary>
    ''' Posted as the trainer in CreateSession and expected back in the TeacherId column of the new
    ''' row.
    ''' </summary>
    Private Const Bruno = "9b3e7d21-4a6c-4f85-b0d2-3c1e8f5a7b22"
    Private ReadOnly Cookies As New Net.CookieContainer
    ''' <summary>
    ''' Redirects are not followed, so tests read the Location header to see where a page sends
    ''' them; xUnit builds a new instance for each test, so each one starts with an empty cookie jar
    ''' and signed out.
    ''' </summary>
    Private ReadOnly Browser As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = Cookies}) With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}

    ' Opens the page, then posts its form back with its hidden fields and the given name, value pairs
    Private Function PostBack(page As String, ParamArray fields() As String) As HttpResponseMessage
        ' Picks up every WebForms hidden field whose name starts with two underscores from the
        ' rendered markup; the regex assumes the attributes appear in name, id, value order. The
        ' given pairs then overwrite or add entries, so passing __EVENTTARGET posts back as a link
        ' button would.
        Dim form = Regex.Matches(Browser.GetStringAsync(page).Result, "name=""(__\w+)"" id=""\w+"" value=""([^""]*)""").ToDictionary(Function(m) m.Groups(1).Value, Function(m) m.Groups(2).Value)
        ' fields alternates names and values, so an odd count fails on fields(i + 1).
        For i = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Return Browser.PostAsync(page, New FormUrlEncodedContent(form)).Result
    End Function

    Private Function SignIn(password As String) As HttpResponseMessage
        ' The names are the controls' full unique ids inside the page's ctl00$MainContent naming
        ' containers.
        Return PostBack("Default.aspx", "ctl00$MainContent$UserNameTxt", "ana.sousa@formacao.pt", "ctl00$MainContent$PasswordTxt", password, "ctl00$MainContent$EntrarBt", "Entrar")
    End Function

    Private Function CreateSession(vacancies As String) As HttpResponseMessage
        ' The caller supplies the vacancies so that an empty string can exercise the page's
        ' validation.
        Return PostBack("Formacao.aspx", "CursoDroLst", "2", "FormadorDrpLst", Bruno, "FormacaoDt", "2026-12-20", "VagasNum", vacancies,
                        "LocalTxt", "Lisboa", "LongitudeTxt", "-9.1393", "LatitudeTxt", "38.7223", "CriarBt", "Criar formação")
    End Function

    Private Function RedirectOf(page As String) As String
        ' Nothing when the response is not a redirect, because Location is then absent.
        Return Browser.GetAsync(page).Result.Headers.Location?.OriginalString
    End Function

    ' The newest session in the stand-in's database, and how many there are
    Private Shared Function Sessions() As Object()
        ' Reads the SQLite file that the database server process builds at start, bypassing the
        ' site.
        Using db As New SqliteConnection("Data Source=" & IO.Path.Combine(IO.Path.GetTempPath(), "Talvedex.db"))
            db.Open()
            Dim reader = New SqliteCommand("select CourseId, TeacherId, CourseDate, Vacancies, Local, Inscriptions, LocalCoordinates, (select count(*) from CoursesSchedule)
                                            from CoursesSchedule order by Id desc limit 1", db).ExecuteReader()
            Dim row(7) As Object
            ' With an empty table nothing is read, so every slot, the count included, stays
            ' Nothing; CLng(Nothing) is 0, so CreateSession_AddsItsRow still expects a count of 1
            ' after its insert.
            If reader.Read() Then reader.GetValues(row)
            Return row
        End Using
    End Function

    <Fact>
    Sub Formacao_WithoutSignIn_GoesToDefault()
        Assert.Equal("/Default.aspx", RedirectOf("Formacao.aspx"))
    End Sub

    <Fact>
    Sub SignIn_WrongPassword_SignsNobodyIn()
        ' The message fragment shows the failure; the following redirect shows that no
        ' authentication cookie was issued.
        Assert.Contains("inválidos", SignIn("errada").Content.ReadAsStringAsync().Result)
        Assert.Equal("/Default.aspx", RedirectOf("Formacao.aspx"))
    End Sub

    <Fact>
    Sub SignIn_ShowsUserTrainersAndActiveCoursesInNameOrder()
        ' The right password gives the redirect that EntrarBt_Click makes on SignInStatus.Success.
        Assert.Equal("/Formacao.aspx", SignIn("Formacao#2026").Headers.Location.OriginalString)
        Dim page = Browser.GetStringAsync("Formacao.aspx").Result
        Assert.Contains(">Ana Sousa</span>", page)
        Assert.Contains("src=""data:image/jpg;base64,/9j/", page)
        ' Every option of every dropdown in page order, courses first and then trainers;
        ' entity-encoded text is compared exactly as sent.
        Assert.Equal({"Excel Avan&#231;ado", "Primeiros Socorros", "Ana Sousa", "Bruno Costa", "carla.matos@formacao.pt"},
                     Regex.Matches(page, "<option value=""[^""]+"">([^<]+)<").Select(Function(m) m.Groups(1).Value))
        ' Still signed in after the session is lost
        Cookies.GetCookies(Browser.BaseAddress)("ASP.NET_SessionId").Expired = True
        ' Only the session cookie is expired; the authentication cookie is still sent, so the page
        ' still renders for a signed-in user.
        Assert.Contains("Bruno Costa", Browser.GetStringAsync("Formacao.aspx").Result)
    End Sub

    <Fact>
    Sub CreateSession_AddsItsRow()
        SignIn("Formacao#2026")
        Dim before = Sessions()(7)
        Assert.Equal("/Presencas.aspx", CreateSession("12").Headers.Location.OriginalString)
        Dim row = Sessions()
        ' Take(6) compares the first six columns: SQLite integers come back as Long, the date as
        ' text, and Inscriptions starts at 0.
        Assert.Equal(New Object() {2L, Bruno, "2026-12-20 00:00:00", 12L, "Lisboa", 0L}, row.Take(6))
        ' LocalCoordinates is a byte blob holding latitude at offset 6 and longitude at offset 14,
        ' the reverse of the order posted in CreateSession.
        Assert.Equal({38.7223, -9.1393}, {BitConverter.ToDouble(row(6), 6), BitConverter.ToDouble(row(6), 14)})
        Assert.Equal(CLng(before) + 1, row(7))
    End Sub

    <Fact>
    Sub CreateSession_WithoutVacancies_AddsNothing()
        SignIn("Formacao#2026")
        Dim before = Sessions()(7)
        ' An empty vacancies field makes the page show its validation message instead of
        ' redirecting, and the count must not change.
        Assert.Contains("Para criar uma formação, necessita de indicar as vagas!", CreateSession("").Content.ReadAsStringAsync().Result)
        Assert.Equal(before, Sessions()(7))
    End Sub

    <Fact>
    Sub SignOut_GoesToDefaultAndStaysOut()
        SignIn("Formacao#2026")
        ' Setting __EVENTTARGET to SairBt raises that control's postback without posting a button
        ' field.
        Assert.Equal("/Default.aspx", PostBack("Formacao.aspx", "__EVENTTARGET", "SairBt").Headers.Location.OriginalString)
        Assert.Equal("/Default.aspx", RedirectOf("Formacao.aspx"))
    End Sub

    <Fact>
    Sub ViewSwitcher_FlipsTheView()
        ' Captures the current view, the switch link and the view it offers.
        Dim switcher = Regex.Match(Browser.GetStringAsync("Default.aspx").Result, "(\w+) \| <a href=""([^""]+)"">Mudar para (\w+)")
        Assert.Equal({"Desktop", "Mobile"}, {switcher.Groups(1).Value, switcher.Groups(3).Value})
        ' The switch handler stores the chosen view in a cookie and redirects to the ReturnUrl in
        ' the link's query, here Default.aspx.
        Assert.Equal("/Default.aspx", RedirectOf(switcher.Groups(2).Value))
        ' The view cookie now overrides browser detection, so the same page renders the mobile
        ' view and offers Desktop.
        Assert.Matches("Mobile \| <a href=""[^""]+"">Mudar para Desktop", Browser.GetStringAsync("Default.aspx").Result)
    End Sub
End Class
