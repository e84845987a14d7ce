' Test helpers: a browser-like client for the running site (cookies, form state, postbacks), the
' database and the mailbox.
Imports System.IO
Imports System.Net.Http
Imports Npgsql

''' <summary>
''' Each page fetched replaces Html, Url and Fields. Every post sends a copy of Fields, plus any
''' button or event keys, to the current page's form action, and then rebuilds the state from the
''' answer. Calls must therefore follow one another on the page the browser holds.
''' </summary>
Public Class Browser
    Public Const BaseUrl As String = "http://127.0.0.1:8080/"
    ''' <summary>
    ''' Both clients share one CookieContainer, so the session cookie from logging in goes with
    ''' every request. noFollow does not follow redirects, which lets RedirectOf read Location.
    ''' </summary>
    Private ReadOnly client As HttpClient
    Private ReadOnly noFollow As HttpClient
    Public Html As String = ""
    Public Url As String = ""
    ''' <summary>
    ''' Load clears and refills this after every answer. Tests set values here before posting, and a
    ''' name not yet present is added.
    ''' </summary>
    Public ReadOnly Fields As New Dictionary(Of String, String)

    Public Sub New()
        Dim cookies As New CookieContainer()
        client = New HttpClient(New HttpClientHandler With {.CookieContainer = cookies}) With {.Timeout = TimeSpan.FromSeconds(60)}
        noFollow = New HttpClient(New HttpClientHandler With {.CookieContainer = cookies, .AllowAutoRedirect = False})
    End Sub

    ''' <summary>
    ''' Every seeded user logs in with the same password.
    ''' </summary>
    Public Shared Function LoggedIn(ByVal biocode As String) As Browser
        Dim b As New Browser()
        b.Login(biocode, "pass123")
        Return b
    End Function

    Public Function [Get](ByVal path As String) As Browser
        Return Load(client.GetAsync(BaseUrl & path).Result)
    End Function

    ''' <summary>
    ''' The login page is loaded first so that Fields holds its hidden fields and Post has a form
    ''' action to send to.
    ''' </summary>
    Public Function Login(ByVal biocode As String, ByVal password As String) As Browser
        [Get]("Login.aspx")
        Fields("txtBiocode") = biocode
        Fields("txtPassword") = password
        Return Click("btnLogin")
    End Function

    ' Posts the form back as __doPostBack(target, argument) does.
    Public Function PostBack(ByVal target As String, Optional ByVal argument As String = "") As Browser
        ' The event keys go into a copy, so they are sent with this post only.
        Dim form As New Dictionary(Of String, String)(Fields)
        form("__EVENTTARGET") = target
        form("__EVENTARGUMENT") = argument
        Return Post(form)
    End Function

    ' Posts the form with a submit button as a browser does with a file input (empty name: no file).
    Public Function ClickWithFile(ByVal button As String, ByVal input As String, ByVal fileName As String, ByVal data As Byte()) As Browser
        Dim form As New Dictionary(Of String, String)(Fields)
        ' The button's name in the form is what tells the page which submit button was pressed.
        ' The value "x" is not used for that.
        form(button) = "x"
        Return Post(form, Tuple.Create(input, fileName, data))
    End Function

    ' Posts back as PostBack does, without following the answer's redirect; returns where it leads.
    Public Function RedirectOf(ByVal target As String) As String
        Dim form As New Dictionary(Of String, String)(Fields)
        form("__EVENTTARGET") = target
        form("__EVENTARGUMENT") = ""
        ' The form action is resolved against the current Url, as Post does. Only a 302 answer is
        ' accepted.
        Dim response = noFollow.PostAsync(New Uri(New Uri(Url), FormAction()), New FormUrlEncodedContent(form)).Result
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Return WebUtility.UrlDecode(response.Headers.Location.ToString())
    End Function

    Private Function FormAction() As String
        ' This is the first form's action, HTML-decoded so that an encoded "&amp;" becomes "&"
        ' before the Uri is built.
        Return WebUtility.HtmlDecode(Regex.Match(Html, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
    End Function

    ' Posts the form back with a submit button.
    Public Function Click(ByVal button As String) As Browser
        Dim form As New Dictionary(Of String, String)(Fields)
        form(button) = "x"
        Return Post(form)
    End Function

    Public Function Post(ByVal form As Dictionary(Of String, String), Optional ByVal file As Tuple(Of String, String, Byte()) = Nothing) As Browser
        Dim address As New Uri(New Uri(Url), FormAction())
        ' Without a file the form is URL-encoded. With one, each field becomes its own multipart
        ' part, followed by the file part.
        If file Is Nothing Then Return Load(client.PostAsync(address, New FormUrlEncodedContent(form)).Result)
        Dim content As New MultipartFormDataContent()
        For Each kv In form
            content.Add(New StringContent(kv.Value), kv.Key)
        Next
        Dim part As New ByteArrayContent(file.Item3)
        ' The quotes are written in by hand so that the name and file name appear quoted in the
        ' header. An empty file name is what ClickWithFile treats as "no file".
        part.Headers.ContentDisposition = New Headers.ContentDispositionHeaderValue("form-data") With {.Name = """" & file.Item1 & """", .FileName = """" & file.Item2 & """"}
        part.Headers.ContentType = New Headers.MediaTypeHeaderValue("application/octet-stream")
        content.Add(part)
        Return Load(client.PostAsync(address, content).Result)
    End Function

    Private Function Load(ByVal response As HttpResponseMessage) As Browser
        Html = response.Content.ReadAsStringAsync().Result
        ' RequestUri is taken from the last request, after any redirects, so a successful login
        ' leaves Url on the page it was sent to.
        Url = response.RequestMessage.RequestUri.ToString()
        Assert.True(response.IsSuccessStatusCode, Url & " answered " & CInt(response.StatusCode) & ": " & Html)
        ' Fields is rebuilt the way a browser fills a form. Inputs need a name and must not be
        ' disabled. Buttons, images and file inputs are skipped, as are unchecked boxes and
        ' radios. A checked box without a value sends "on". A later element with the same name
        ' overwrites an earlier one.
        Fields.Clear()
        For Each m As Match In Regex.Matches(Html, "<input\b([^>]*)>", RegexOptions.IgnoreCase)
            Dim a = Attributes(m.Groups(1).Value)
            If Not a.ContainsKey("name") OrElse a.ContainsKey("disabled") Then Continue For
            Dim type As String = If(a.ContainsKey("type"), a("type").ToLower(), "text")
            If type = "submit" OrElse type = "button" OrElse type = "image" OrElse type = "file" Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not a.ContainsKey("checked") Then Continue For
            Fields(a("name")) = If(a.ContainsKey("value"), a("value"), If(type = "checkbox", "on", ""))
        Next
        For Each m As Match In Regex.Matches(Html, "<select\b([^>]*)>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim a = Attributes(m.Groups(1).Value)
            If Not a.ContainsKey("name") OrElse a.ContainsKey("disabled") Then Continue For
            Dim options = Regex.Matches(m.Groups(2).Value, "<option\b([^>]*)>", RegexOptions.IgnoreCase)
            If options.Count = 0 Then Continue For
            ' The first option counts unless one is marked selected. If several are, the last one
            ' wins. A select with no options is left out.
            Dim chosen = Attributes(options(0).Groups(1).Value)
            For Each o As Match In options
                Dim oa = Attributes(o.Groups(1).Value)
                If oa.ContainsKey("selected") Then chosen = oa
            Next
            Fields(a("name")) = If(chosen.ContainsKey("value"), chosen("value"), "")
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea\b([^>]*)>(.*?)</textarea>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim a = Attributes(m.Groups(1).Value)
            ' A leading newline right after <textarea> is not part of its value in HTML, so
            ' leading CR, LF and tab are trimmed.
            If a.ContainsKey("name") AndAlso Not a.ContainsKey("disabled") Then Fields(a("name")) = WebUtility.HtmlDecode(m.Groups(2).Value).TrimStart(ChrW(13), ChrW(10), ChrW(9))
        Next
        Return Me
    End Function

    Private Shared Function Attributes(ByVal text As String) As Dictionary(Of String, String)
        Dim a As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        ' Keys are case-insensitive. A bare attribute such as checked or disabled is stored with
        ' an empty value, which is enough for the ContainsKey tests in Load.
        For Each m As Match In Regex.Matches(text, "([\w:-]+)(?:\s*=\s*(?:""([^""]*)""|'([^']*)'))?")
            a(m.Groups(1).Value) = WebUtility.HtmlDecode(If(m.Groups(2).Success, m.Groups(2).Value, m.Groups(3).Value))
        Next
        Return a
    End Function

    ' The text of the element with this id (tags removed), or Nothing when it is not on the page.
    Public Function Text(ByVal id As String) As String
        ' The first element with this id is used, up to the first closing tag of the same name.
        Dim m = Regex.Match(Html, "<(\w+)[^>]*\bid=""" & Regex.Escape(id) & """[^>]*>(.*?)</\1>", RegexOptions.Singleline)
        If Not m.Success Then Return Nothing
        Return WebUtility.HtmlDecode(Regex.Replace(m.Groups(2).Value, "<[^>]+>", "")).Trim()
    End Function

    Public Function Has(ByVal id As String) As Boolean
        ' This only looks for the id in double quotes, on any element, visible or not.
        Return Regex.IsMatch(Html, "\bid=""" & Regex.Escape(id) & """")
    End Function

    ' The texts of the visible cells of grdApproval, a row at a time.
    Public Function ListRows() As List(Of String())
        Dim table = Regex.Match(Html, "<table[^>]*id=""grdApproval"".*?</table>", RegexOptions.Singleline).Value
        ' Only rows with an onclick count. Cells are decoded but keep any tags they hold.
        Return Regex.Matches(table, "<tr[^>]*onclick.*?</tr>", RegexOptions.Singleline).Cast(Of Match) _
            .Select(Function(r) Regex.Matches(r.Value, "<td class=""tcell-center""[^>]*>(.*?)</td>").Cast(Of Match) _
            .Select(Function(c) WebUtility.HtmlDecode(c.Groups(1).Value)).ToArray()).ToList()
    End Function

    ' The scripts that ask for an alert, as SendAlertJS('title','message','icon').
    Public Function Alerts() As List(Of String)
        ' Each match runs from SendAlertJS( to the first semicolon, so an alert text holding a
        ' semicolon would be cut there.
        Return Regex.Matches(Html, "SendAlertJS\([^;]*\);").Cast(Of Match).Select(Function(m) m.Value).ToList()
    End Function

    Public Function ShowsModal(ByVal id As String) As Boolean
        ' This looks for the script that shows the modal, not at whether the modal is visible.
        Return Html.Contains("$('#" & id & "').modal('show')")
    End Function
End Class

Public Module Db
    ''' <summary>
    ''' The root is found once, when the module is first used.
    ''' </summary>
    Private ReadOnly Root As String = FindRoot()

    Private Function FindRoot() As String
        Dim d As String = AppContext.BaseDirectory
        ' The search climbs from the test binaries until a folder holds src/Web.config.
        While Not File.Exists(Path.Combine(d, "src", "Web.config"))
            d = Path.GetDirectoryName(d)
        End While
        Return d
    End Function

    Public ReadOnly Property RootPath As String
        Get
            Return Root
        End Get
    End Property

    Private Function Setting(ByVal key As String) As String
        ' The key and value attributes must come in that order in Web.config. The connection below
        ' takes its user name and its database from the same "Database" setting.
        Return Regex.Match(File.ReadAllText(Path.Combine(Root, "src", "Web.config")), "key=""" & key & """ value=""([^""]*)""").Groups(1).Value
    End Function

    ' Brings the database (and with it the stored signatures) back to the seed, and empties the mailbox.
    Public Sub Reset()
        ' The load script runs directly and must exit with 0. A4 relies on it also removing stored
        ' signatures.
        Dim p = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo(Path.Combine(Root, "db", "load.sh")) With {.UseShellExecute = False})
        p.WaitForExit()
        Assert.Equal(0, p.ExitCode)
        ' Mails are files in the mailbox's "new" folder. Removing them empties the mailbox for the
        ' next test.
        Dim mail As String = Path.Combine(Root, "run", "mail", "new")
        If Directory.Exists(mail) Then
            For Each f In Directory.GetFiles(mail)
                File.Delete(f)
            Next
        End If
    End Sub

    Public Function Scalar(ByVal sql As String, ParamArray values() As Object) As Object
        ' A new connection is opened for each call, so each statement commits on its own and holds
        ' nothing open. Values go in order as $1, $2, and so on. ExecuteScalar returns the first
        ' column of the first row, and count(*) comes back as a Long, which is why tests compare
        ' against 2L.
        Using con As New NpgsqlConnection($"Host=127.0.0.1;Username={Setting("Database")};Password={Setting("eLeave")};Database={Setting("Database")}")
            con.Open()
            Using cmd As New NpgsqlCommand(sql, con)
                For Each v In values
                    cmd.Parameters.Add(New NpgsqlParameter With {.Value = v})
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ' How many database sessions sit in a transaction that no one ends.
    Public Function OpenTransactions() As Long
        ' pg_stat_activity covers every session on the server. The LIKE matches both "idle in
        ' transaction" and its "(aborted)" form.
        Return CLng(Scalar("SELECT count(*) FROM pg_stat_activity WHERE state LIKE 'idle in transaction%'"))
    End Function

    ' The messages in the mailbox, as text.
    Public Function Mails() As List(Of String)
        Dim mail As String = Path.Combine(Root, "run", "mail", "new")
        If Not Directory.Exists(mail) Then Return New List(Of String)
        ' Each mail is read whole, so any header or body text can be searched with Contains.
        Return Directory.GetFiles(mail).Select(Function(f) File.ReadAllText(f)).ToList()
    End Function
End Module

' Tests that change the database run one at a time.
<CollectionDefinition("site", DisableParallelization:=True)>
Public Class SiteCollection
End Class
