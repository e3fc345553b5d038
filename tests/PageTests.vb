Imports System.IO
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite
Imports Xunit

' Drives the page as it runs (host/start.sh) over HTTP, on rows put straight into its database.
Public Class PageTests
    ''' <summary>
    ''' The site must already be running at this address; the tests do not start it.
    ''' </summary>
    Private Const Site As String = "http://127.0.0.1:8080"
    Private Const PagePath As String = "/admin/pstrength/Default.aspx"
    ''' <summary>
    ''' Four folders up from the test output folder is treated as the repository root, which holds
    ''' src/ and its SQLite database.
    ''' </summary>
    Private Shared ReadOnly Root As String = Path.Combine(AppContext.BaseDirectory, "../../../..")
    Private client As HttpClient
    Private page As String

    Public Sub New()
        ' xUnit builds a new instance for each test, so every test starts with only policy 1, no
        ' password lists, no saved grid settings, and 'admin' as the one holder of the role.
        Db("DELETE FROM PasswordStrengthPolicies WHERE PasswordStrengthPolicyID <> 1; DELETE FROM PasswordLists; DELETE FROM GridSettings;
            DELETE FROM SecurityAdministrators; INSERT INTO SecurityAdministrators VALUES ('admin', 'PS Password Strength Policies')")
        NewSession()
    End Sub

    Private Shared Function Db(sql As String, ParamArray values() As Object) As Object
        Using connection As New SqliteConnection("Data Source=" & Path.Combine(Root, "src/App_Data/site.db"))
            connection.Open()
            Dim command = connection.CreateCommand()
            command.CommandText = sql
            For index = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & index, values(index))
            Next
            ' ExecuteScalar returns the first column of the first row. SQLite integers come back
            ' as Long, which is why the asserts compare with 1L.
            Return command.ExecuteScalar()
        End Using
    End Function

    Private Shared Sub AddPolicy(id As Integer, name As String, Optional compliance As Integer = 2)
        ' The VALUES list must match the table's column order. @p1 is used twice, so the
        ' description becomes "About " plus the name, which the list test looks for in a title
        ' attribute.
        Db("INSERT INTO PasswordStrengthPolicies VALUES (@p0, @p1, 'About ' || @p1, 1, 1, 1, 0, 12, 1, @p2, 0, 5)", id, name, compliance)
    End Sub

    Private Sub NewSession()
        ' A new handler brings its own empty cookie jar, so the next request starts a new session.
        ' Redirects are not followed, so tests can read the Location header.
        client = New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
    End Sub

    Private Function Send(url As String, Optional fields As Dictionary(Of String, String) = Nothing) As HttpResponseMessage
        Dim response = If(fields Is Nothing, client.GetAsync(Site & url), client.PostAsync(Site & url, New FormUrlEncodedContent(fields))).Result
        ' page always holds the last response body. PostBack, ItemOf and RowCount read from it, so
        ' they must follow a Send of the page.
        page = response.Content.ReadAsStringAsync().Result
        Return response
    End Function

    Private Function SignIn(user As String, Optional url As String = "/signin.aspx?ReturnUrl=/") As HttpResponseMessage
        Return Send(url, New Dictionary(Of String, String) From {{"UserName", user}})
    End Function

    Private Function OpenAs(user As String) As HttpResponseMessage
        SignIn(user)
        Return Send(PagePath)
    End Function

    ''' <summary>Posts the form back as the browser's __doPostBack(target, argument) does.</summary>
    Private Function PostBack(target As String, Optional argument As String = "", Optional action As String = "Grid Layout Actions...") As HttpResponseMessage
        ' The combo box value is posted every time because its LoadPostData reads it. Only a value
        ' that differs from the stored selection raises its change event.
        Dim fields As New Dictionary(Of String, String) From {{"__EVENTTARGET", target}, {"__EVENTARGUMENT", argument}, {"GridActionsComboBox", action}}
        For Each name In {"__VIEWSTATE", "__EVENTVALIDATION"}
            ' The hidden field values come from the last page. A field that is missing gives ""
            ' through the empty group match.
            fields(name) = Regex.Match(page, "id=""" & name & """ value=""([^""]*)""").Groups(1).Value
        Next
        Return Send(PagePath, fields)
    End Function

    ''' <summary>The UniqueID of the grid item that shows a policy.</summary>
    Private Function ItemOf(policyName As String) As String
        ' Finds the postback link whose text is the policy name (quotes appear HTML-encoded as
        ' &#39;) and returns its naming prefix, such as RadGrid1$Item3. An unknown name gives "".
        Return Regex.Match(page, "(RadGrid1\$Item\d+)\$LinkButton1&#39;,&#39;&#39;\)"">" & policyName & "<").Groups(1).Value
    End Function

    Private Function RowCount() As Integer
        ' Each shown row has exactly one name link, so counting those links counts the rows.
        Return Regex.Matches(page, "\$LinkButton1&#39;").Count
    End Function

    ''' <summary>Rewrites a file that restarts the site, and waits until the site answers again.</summary>
    Private Sub Rewrite(file As String, text As String)
        IO.File.WriteAllText(file, text)
        ' The first sleep gives the restart time to begin before polling starts. The loop then
        ' polls up to 60 times, 500 ms apart (about 30 s), and carries on silently if the site
        ' never answers.
        Threading.Thread.Sleep(1000)
        For attempt = 1 To 60
            If Send("/signin.aspx").IsSuccessStatusCode Then Exit For
            Threading.Thread.Sleep(500)
        Next
    End Sub

    <Fact>
    Public Sub ListShowsEveryPolicyWithItsStrengthAsText()
        ' Compliance values 0 to 4 are expected to appear as the five strength words in the order
        ' listed below.
        For compliance = 0 To 4
            AddPolicy(compliance + 2, "Policy " & compliance, compliance)
        Next
        OpenAs("admin")
        Assert.Contains(".BaseColor", page)
        Assert.Contains("title=""About Policy 4""", page)
        For Each strength In {"Very Poor", "Weak", "Average", "Strong", "Excellent"}
            Assert.Contains("<td>" & strength & "</td>", page)
        Next
    End Sub

    <Fact>
    Public Sub ExpandingAPolicyShowsItsPasswordListsWithoutFolders()
        AddPolicy(2, "Banking")
        ' Branches has 1 in the last column and belongs to policy 2, and Web belongs to policy 1.
        ' Only Tellers is expected to show, with its tree path.
        Db("INSERT INTO PasswordLists VALUES (1, 'Tellers', '', NULL, 2, '\Bank\Tellers', 0), (2, 'Branches', '', NULL, 2, '\Bank', 1),
            (3, 'Web', '', NULL, 1, '\Web', 0)")
        OpenAs("admin")
        PostBack(ItemOf("Banking") & "$Expand")
        Assert.Contains("(Tree Path = \Bank\Tellers)", page)
        Assert.DoesNotContain("Branches", page)
        Assert.DoesNotContain("\Web)", page)
    End Sub

    <Fact>
    Public Sub PolicyNameOpensItsEditPage()
        AddPolicy(7, "Banking")
        OpenAs("admin")
        Assert.EndsWith("/admin/pstrength/edit.aspx?passwordstrengthpolicyid=7", PostBack(ItemOf("Banking") & "$LinkButton1").Headers.Location.ToString())
    End Sub

    <Fact>
    Public Sub AddOpensTheAddPage()
        OpenAs("admin")
        Assert.EndsWith("/admin/pstrength/add.aspx", PostBack("AddButton").Headers.Location.ToString())
    End Sub

    <Fact>
    Public Sub DeleteMovesThePasswordListsToTheDefaultPolicyWhichCannotBeDeleted()
        AddPolicy(2, "Banking")
        Db("INSERT INTO PasswordLists VALUES (1, 'Tellers', '', NULL, 2, '\Bank', 0)")
        OpenAs("admin")
        ' The Default Policy row is expected to have no menu postback link. The forced postback
        ' against it below must leave that policy in place.
        Assert.DoesNotContain(ItemOf("Default Policy") & "$RadMenu1&#39;", page)
        ' The argument "1" is an index into the menu's depth-first item list, so it picks the
        ' second item.
        PostBack(ItemOf("Default Policy") & "$RadMenu1", "1")
        PostBack(ItemOf("Banking") & "$RadMenu1", "1")
        Assert.Contains(">Default Policy<", page)
        Assert.DoesNotContain(">Banking<", page)
        Assert.Equal(1L, Db("SELECT COUNT(*) FROM PasswordStrengthPolicies"))
        Assert.Equal(1L, Db("SELECT PasswordStrengthPolicyID FROM PasswordLists"))
    End Sub

    <Fact>
    Public Sub LayoutActionsSetThePageSizeAndSaveItForTheNextVisit()
        ' The 23 added policies plus Default Policy make 24 rows. That is more than both 10 and
        ' 20, so each page size shows a different count.
        For id = 2 To 24
            AddPolicy(id, "Policy " & id)
        Next
        OpenAs("admin")
        ' Saving before any size is chosen stores the grid's default page size of 10.
        PostBack("GridActionsComboBox", action:="Save")
        Assert.Contains("displayPopupMessage('Grid Settings Successfully Saved.')", page)
        Assert.Equal(10L, Db("SELECT PageSize FROM GridSettings"))
        PostBack("GridActionsComboBox", action:="20")
        Assert.Equal(20, RowCount())
        ' A fresh session has no view state, so the 20 shown next can only come from the saved
        ' GridSettings row.
        NewSession()
        OpenAs("admin")
        Assert.Equal(20, RowCount())
        PostBack("GridActionsComboBox", action:="0")
        Assert.Equal(24, RowCount())
        NewSession()
        OpenAs("admin")
        Assert.Equal(24, RowCount())
        ' Choosing a size is expected to save it as well. Exactly one row with 0 shows that the
        ' saved row was replaced, not added to.
        Assert.Equal(1L, Db("SELECT COUNT(*) FROM GridSettings WHERE PageSize = 0"))
    End Sub

    <Fact>
    Public Sub PagerAndSortableHeaderPageAndOrderTheGrid()
        ' The 11 added policies plus Default Policy make 12 rows. The "00" format makes text order
        ' match number order, so page 2 at size 10 holds Policy 11 and Policy 12.
        For id = 2 To 12
            AddPolicy(id, "Policy " & id.ToString("00"))
        Next
        OpenAs("admin")
        ' Pager link IDs are the page index plus one, with Page0 as the previous arrow. Page2
        ' therefore has CommandArgument 1, the second page.
        PostBack("RadGrid1$Page2")
        Assert.Equal(2, RowCount())
        Assert.Contains(">Policy 12<", page)
        PostBack("RadGrid1$SortPolicyName")
        ' The first click sorts by name ascending and the second sorts descending, while the page
        ' index stays at 1. Descending order runs Policy 12 down to Policy 02 and then Default
        ' Policy, so page 2 shows Policy 02 and Default Policy.
        PostBack("RadGrid1$SortPolicyName")
        Assert.Contains(">Default Policy<", page)
    End Sub

    <Fact>
    Public Sub UserWithoutTheRoleIsRefused()
        Assert.Equal("/error/nonsecurityadmin.aspx", OpenAs("guest").Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub SessionWithoutAUserSignsInAndComesBack()
        Dim signIn = Send(PagePath).Headers.Location.OriginalString
        ' HttpUtility.UrlEncode writes lowercase hex, which is why the expected ReturnUrl contains
        ' %2f.
        Assert.Equal("/signin.aspx?ReturnUrl=%2fadmin%2fpstrength%2fDefault.aspx", signIn)
        Assert.Equal(PagePath, Me.SignIn("admin", signIn).Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub PassiveNodeDisablesAddActionsAndDelete()
        Dim config = Path.Combine(Root, "src/web.config")
        Dim original = File.ReadAllText(config)
        ' Writing web.config restarts the site, and Session_Start then puts PassiveNode true into
        ' each new session. Finally restores the original text even when an assert fails.
        Rewrite(config, original.Replace("""PassiveNode"" value=""false""", """PassiveNode"" value=""true"""))
        Try
            AddPolicy(2, "Banking")
            OpenAs("admin")
            Assert.Contains("stLink_Disabled""", page)
            Assert.Matches("<select[^>]* disabled=", page)
            ' No row may offer a menu postback link while the node is passive.
            Assert.DoesNotContain("$RadMenu1&#39;", page)
        Finally
            Rewrite(config, original)
        End Try
    End Sub
End Class
