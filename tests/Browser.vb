' Drives the started site as a browser does: keeps the session cookie and posts each page's form back.
Public Class Browser
    ''' <summary>
    ''' HttpClient's default handler keeps cookies and follows redirects, which holds the session
    ''' across calls.
    ''' </summary>
    Private ReadOnly client As New HttpClient()
    Public Property Url As Uri
    Public Property Html As String

    Public Function Open(path As String) As String
        Return Send(New HttpRequestMessage(HttpMethod.Get, "http://localhost:8080" & path))
    End Function

    Public Sub SignIn(userName As String)
        ' Loading the sign-in form first sets Html and Url, which PostBack reads and posts back
        ' to.
        Open("/signin.ashx?ReturnUrl=/")
        PostBack(Nothing, "UserName", userName, "ScreenResolution", "1920x1080")
    End Sub

    ' Posts the form back as the control named by target does, with the given fields changed; a field
    ' named ImportFileUpload is sent as a file.
    Public Function PostBack(target As String, ParamArray fields() As String) As String
        Dim form As New Dictionary(Of String, String)
        ' Only one branch of the pattern matches each time, so joining groups 1 and 3, and 2 and
        ' 4, gives the field's name and value; radios are kept only when checked, and a select
        ' posts its selected option.
        For Each field As Match In Regex.Matches(Html, "<input(?![^>]*type=""radio""(?![^>]*checked))[^>]*name=""([^""]*)""(?:[^>]*?value=""([^""]*)"")?|" &
                                                      "<select[^>]*name=""([^""]*)"".*?value=""([^""]*)"" selected", RegexOptions.Singleline)
            form(field.Groups(1).Value & field.Groups(3).Value) = WebUtility.HtmlDecode(field.Groups(2).Value & field.Groups(4).Value)
        Next
        form("__EVENTTARGET") = target
        ' fields come in name/value pairs, so an odd count runs past the end of the array.
        For i = 0 To fields.Length - 1 Step 2
            form(fields(i)) = fields(i + 1)
        Next
        Dim content As New MultipartFormDataContent()
        For Each field In form
            ' A non-empty ImportFileUpload is posted as passwords.txt; an empty one gets a file
            ' name made of two quote marks, which the import test expects the page to treat as no
            ' file chosen.
            If field.Key = "ImportFileUpload" Then content.Add(New StringContent(field.Value), field.Key, If(field.Value = "", """""", "passwords.txt")) Else content.Add(New StringContent(If(field.Value, "")), field.Key)
        Next
        ' Posts to the address of the page last loaded, as the page's own form does.
        Return Send(New HttpRequestMessage(HttpMethod.Post, Url) With {.Content = content})
    End Function

    Private Function Send(request As HttpRequestMessage) As String
        Dim response = client.SendAsync(request).Result
        ' After redirects, RequestUri is the final address, which the tests check.
        Url = response.RequestMessage.RequestUri
        Html = response.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    Public Shared Function Sql(text As String, ParamArray values() As Object) As DataTable
        ' Uses the same @p0, @p1 naming as Common.Query, but against a fixed local database.
        Dim command As New NpgsqlCommand(text, New NpgsqlConnection("Host=localhost;Database=backend;Username=backend;Password=backend"))
        For i = 0 To values.Length - 1
            command.Parameters.AddWithValue("p" & i, values(i))
        Next
        Dim table As New DataTable()
        Using adapter As New NpgsqlDataAdapter(command)
            adapter.Fill(table)
        End Using
        Return table
    End Function
End Class
