' End-to-end tests of the bad passwords pages against the site that start.sh started.
Public Class BadPasswordsTests
    Private Const Page As String = "/admin/passwordresetportal/badpasswords/default.aspx"
    Private ReadOnly admin As New Browser()

    Public Sub New()
        ' xUnit makes a new instance for each test, so each test starts from these tables; RESTART
        ' IDENTITY restarts the ids at 1, so ordering by id follows insertion order.
        Browser.Sql("TRUNCATE badpasswords RESTART IDENTITY; DELETE FROM gridsettings; DELETE FROM securityadminroles; " &
                    "UPDATE systemsettings SET usepwned = false; INSERT INTO securityadminroles VALUES ('admin', 'PR Bad Passwords')")
        admin.SignIn("admin")
    End Sub

    Private Shared Sub Store(ParamArray passwords() As String)
        ' CObj passes the array as the single parameter @p0, and unnest inserts one row for each
        ' element, in order.
        Browser.Sql("INSERT INTO badpasswords (badpassword) SELECT unnest(@p0)", CObj(passwords))
    End Sub

    Private Shared Function Stored() As Object
        ' Gives the passwords in id order joined by commas, such as "first,third"; with no rows,
        ' string_agg gives a null.
        Return Browser.Sql("SELECT string_agg(badpassword, ',' ORDER BY badpasswordid) FROM badpasswords").Rows(0)(0)
    End Function

    Private Shared Function UsePwned() As Boolean
        Return Browser.Sql("SELECT usepwned FROM systemsettings").Rows(0)(0)
    End Function

    Private Shared Function RowCount(html As String) As Integer
        ' Counts the rows the grid shows by the RadMenu1 that each row holds.
        Return Regex.Matches(html, "<div id=""RadGrid1_\w+_RadMenu1").Count
    End Function

    Private Shared Function LinkClass(html As String, id As String) As String
        ' Takes the last class of the element with this id, so class="a stLink_Disabled" gives
        ' "stLink_Disabled"; the id must come before the class in the tag, or the result is "".
        Return Regex.Match(html, "id=""" & id & """[^>]*class=""(?:\w+ )*(\w+)""").Groups(1).Value
    End Function

    <Fact>
    Public Sub AdminSeesEveryStoredPasswordAndTheStoredChoice()
        Store("first", "a<b", "third")
        Browser.Sql("UPDATE systemsettings SET usepwned = true")
        Dim html = admin.Open(Page)
        ' The stored a<b must come out HTML-encoded.
        Assert.Matches("first[\s\S]*a&lt;b[\s\S]*third", html)
        Assert.Contains("value=""Pwned"" checked=""checked""", html)
        Assert.Equal("stLink_Disabled", LinkClass(html, "ImportButton"))
    End Sub

    ' Signs in new sessions until the page shows Add as the PassiveNode setting says.
    Private Shared Function OpenAsNode(passive As Boolean) As Browser
        Dim browser As Browser
        ' Changing web.config restarts the site, and PassiveNode is copied into the session at
        ' sign-in, so each attempt signs in a new session; after 60 failed tries the last browser
        ' is returned anyway.
        For attempt = 1 To 60
            browser = New Browser()
            browser.SignIn("admin")
            If LinkClass(browser.Open(Page), "AddButton") = If(passive, "stLink_Disabled", "stLink") Then Exit For
            Threading.Thread.Sleep(1000)
        Next
        Return browser
    End Function

    <Fact>
    Public Sub PageSendsToSignInOrErrorAndDisablesEditsOnPassiveNode()
        Dim visitor As New Browser()
        visitor.Open(Page)
        ' HttpClient follows the redirect, so Url holds the final address.
        Assert.Equal("/signin.ashx", visitor.Url.AbsolutePath)
        visitor.SignIn("someone")
        visitor.Open(Page)
        Assert.Equal("/error/nonsecurityadmin.aspx", visitor.Url.AbsolutePath)

        Dim config = AppDomain.CurrentDomain.BaseDirectory & "/../../../../src/web.config"
        Dim original = IO.File.ReadAllText(config)
        Try
            ' The Finally block puts the file back and waits for the active node again, so later
            ' tests are not run against a passive site.
            IO.File.WriteAllText(config, original.Replace("""PassiveNode"" value=""false""", """PassiveNode"" value=""true"""))
            Dim node = OpenAsNode(True)
            Dim html = node.Html
            Assert.Equal("stLink_Disabled", LinkClass(html, "AddButton"))
            Assert.Matches("<select[^>]*disabled", html)
            Assert.Equal("stLink", LinkClass(html, "ImportButton"))
            ' Choosing Pwned and then going back to Bad Passwords must still leave Add disabled on
            ' a passive node.
            node.PostBack("BadPasswordsDatabase_1", "BadPasswordsDatabase", "Pwned")
            Assert.Equal("stLink_Disabled", LinkClass(node.PostBack("BadPasswordsDatabase_0", "BadPasswordsDatabase", "Bad Passwords"), "AddButton"))
        Finally
            IO.File.WriteAllText(config, original)
            OpenAsNode(False)
        End Try
    End Sub

    <Fact>
    Public Sub ChoosingTheDatabaseStoresItAndSetsTheLinks()
        admin.Open(Page)
        Dim html = admin.PostBack("BadPasswordsDatabase_1", "BadPasswordsDatabase", "Pwned")
        Assert.True(UsePwned())
        Assert.Equal("stLink_Disabled", LinkClass(html, "ExportButton"))
        html = admin.PostBack("BadPasswordsDatabase_0", "BadPasswordsDatabase", "Bad Passwords")
        Assert.False(UsePwned())
        Assert.Equal("stLink", LinkClass(html, "ExportButton"))
    End Sub

    <Fact>
    Public Sub GridLayoutActionsSetAndKeepThePageSize()
        Store(Enumerable.Range(1, 25).Select(Function(n) "password" & n).ToArray())
        ' Of 25 stored passwords, the first page shows 10 by default; "20" is saved for admin at
        ' 1920x1080, so a new session with the same user and resolution gets 20, and "0" turns
        ' paging off and shows all 25.
        Assert.Equal(10, RowCount(admin.Open(Page)))
        Assert.Equal(20, RowCount(admin.PostBack("GridActionsComboBox", "GridActionsComboBox", "20")))
        Dim nextVisit As New Browser()
        nextVisit.SignIn("admin")
        Assert.Equal(20, RowCount(nextVisit.Open(Page)))
        Assert.Equal(25, RowCount(nextVisit.PostBack("GridActionsComboBox", "GridActionsComboBox", "0")))
    End Sub

    <Fact>
    Public Sub ExportWritesEveryPasswordAsCsv()
        Store("first", "with ""quote"", and comma")
        admin.Open(Page)
        ' The field with a quote and a comma is wrapped in quotes, with each inner quote doubled.
        Assert.Equal("BadPassword" & vbCrLf & "first" & vbCrLf & """with """"quote"""", and comma""" & vbCrLf, admin.PostBack("ExportButton"))
    End Sub

    <Fact>
    Public Sub DeleteRemovesOnlyThatPassword()
        Store("first", "second", "third")
        ' Each row's menu writes a postback reference with HTML-encoded quotes; match 1 is the
        ' second row, which holds "second".
        Dim menus = Regex.Matches(admin.Open(Page), "__doPostBack\(&#39;(RadGrid1\$\w+\$RadMenu1)&#39;,&#39;(\d+)&#39;\)")
        Dim html = admin.PostBack(menus(1).Groups(1).Value, "__EVENTARGUMENT", menus(1).Groups(2).Value)
        Assert.Equal("first,third", Stored())
        Assert.Equal(2, RowCount(html))
        Assert.DoesNotContain("second", html)
    End Sub

    <Fact>
    Public Sub AddStoresEachPasswordAndRefusesAnEmptyOne()
        ' The empty password comes last, so admin.Html still shows its message.
        For Each password In {"first", "second", ""}
            admin.Open("/admin/passwordresetportal/badpasswords/add.aspx")
            admin.PostBack("SaveButton", "BadPasswordTextBox", password)
        Next
        Assert.Contains("Please enter a Bad Password.", admin.Html)
        Assert.Equal("first,second", Stored())
    End Sub

    <Fact>
    Public Sub ImportStoresEachLineOfTheFile()
        admin.Open("/admin/passwordresetportal/badpasswords/import.aspx")
        Assert.Contains("Please choose a file to import.", admin.PostBack("ImportButton"))
        ' The file mixes CRLF and LF line ends and has one empty line, which must give exactly
        ' three passwords.
        admin.PostBack("ImportButton", "ImportFileUpload", "first" & vbCrLf & "second" & vbLf & vbLf & "third")
        Assert.Equal(Page, admin.Url.AbsolutePath)
        Assert.Equal("first,second,third", Stored())
    End Sub
End Class
