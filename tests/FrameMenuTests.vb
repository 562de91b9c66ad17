''' <summary>
''' Drives /framemenu.aspx under the host that ./start serves. Without a login the page runs as staff
''' role 0 in language 0. Each test starts from rows where every feature is on.
''' </summary>
Public Class FrameMenuTests
    Implements IDisposable

    ''' <summary>
    ''' One shared client serves every test, and every request goes to the same fixed host.
    ''' </summary>
    Private Shared ReadOnly Http As New HttpClient()
    Private ReadOnly Cnn As MySqlConnection

    ''' <summary>
    ''' Each of these items goes into group 50, with its own id as its order. Whether the page shows
    ''' them depends on the feature rows seeded below.
    ''' </summary>
    Private Shared ReadOnly FeatureItems As Integer() = {30001, 527, 15000, 40215, 60037, 40002, 20008, 15146, 15100, 22011, 15105, 30007, 22007, 22005, 22006, 711}
    Private Shared ReadOnly Properties As Integer() = {120, 73, 23, 108, 1008, 151}

    Public Sub New()
        ' This takes the first add element anywhere in web.config, so the BackOffice string must
        ' come first there.
        Dim config = XDocument.Load(IO.Path.Combine(AppContext.BaseDirectory, "../../../../src/web.config"))
        Cnn = New MySqlConnection(config...<add>.First().@connectionString)
        Cnn.Open()
        ' xUnit builds a new instance for each test, so every test starts by emptying and
        ' reseeding all of these tables.
        For Each table In {"TextParam", "PermissionGroup", "PermissionGroupName", "PermissionItem", "PermissionItemName", "StaffPermission", "ProgramProperty", "ProgramPropertyValue", "ProductLevel", "Property", "LinkOtherSystemFeature"}
            Exec("DELETE FROM " & table)
        Next
        ' These are ParamID 3 in LangID 0, the two texts the page turns into its Home and Logout
        ' links. Row 3 is another language and row 4 is another ParamID, so neither should appear.
        Add("TextParam", 1, 3, 0, "Home")
        Add("TextParam", 2, 3, 0, "Logout")
        Add("TextParam", 3, 3, 1, "Accueil")
        Add("TextParam", 4, 4, 0, "Other")

        ' The group orders 1, 2 and 4 put Sales, then Reports, then Features on the page.
        ' NoUrlGroup's only item has no URL, and OtherCategory is in category 1.
        AddGroup(10, 0, 2, "Reports")
        AddGroup(20, 0, 1, "Sales")
        AddGroup(30, 0, 3, "NoUrlGroup")
        AddGroup(40, 1, 0, "OtherCategory")
        AddGroup(50, 0, 4, "Features")
        ' Item 102 has order 1, so Summary comes before item 101.
        AddItem(101, 20, 2, "sale.aspx", "ยอดขาย Real-Time")
        AddItem(102, 20, 1, "rep.aspx?t=2", "Summary")
        AddItem(103, 20, 3, Nothing, "NoUrl")
        AddItem(104, 10, 1, "a.aspx", "Deleted", deleted:=1)
        AddItem(105, 10, 2, "a.aspx", "Child", parent:=101)
        ' Item 106 has two LangID 0 names, Zeta and Alpha. The page is expected to show Alpha once
        ' and never Zeta.
        AddItem(106, 10, 3, "a.aspx", "Zeta")
        Add("PermissionItemName", 106, 0, "Alpha")
        Add("PermissionItemName", 106, 1, "English")
        AddItem(107, 10, 4, "a.aspx", "OtherRole", role:=1)
        AddItem(301, 30, 1, Nothing, "NoUrlItem")
        AddItem(401, 40, 1, "a.aspx", "OtherCategoryItem")
        ' 22004 is seeded with the feature items but is kept out of FeatureItems.
        ' Item22004IsShownOnlyWithProperty140SetTo2 covers it on its own.
        For Each id In FeatureItems.Append(22004)
            AddItem(id, 50, id, "f.aspx", "F" & id)
        Next

        Add("ProductLevel", 1, 1, 1)
        Add("ProductLevel", 0, 0, 3)
        For Each id In Properties
            Add("ProgramProperty", 1, id, 0)
            Add("ProgramPropertyValue", 1, id, 1)
        Next
        ' Property 140 gets a value of 2 but has no ProgramProperty row.
        Add("ProgramPropertyValue", 1, 140, 2)
        Add("Property", 1)
        Add("LinkOtherSystemFeature", 1, 1)
        Add("LinkOtherSystemFeature", 2, 1)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Cnn.Close()
    End Sub

    Private Sub Exec(ByVal sql As String, ByVal ParamArray values() As Object)
        Using cmd As New MySqlCommand(sql, Cnn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub Add(ByVal table As String, ByVal ParamArray values() As Object)
        ' Values go in by position, so arguments must follow each table's column order. Only the
        ' table name is concatenated, because identifiers can't be parameters.
        Exec("INSERT INTO " & table & " VALUES (" & String.Join(",", values.Select(Function(v, i) "@p" & i)) & ")", values)
    End Sub

    Private Sub AddGroup(ByVal id As Integer, ByVal category As Integer, ByVal order As Integer, ByVal name As String)
        Add("PermissionGroup", id, category, order)
        Add("PermissionGroupName", id, 0, name)
        Add("PermissionGroupName", id, 1, name & "-1")
    End Sub

    Private Sub AddItem(ByVal id As Integer, ByVal group As Integer, ByVal order As Integer, ByVal url As String, ByVal name As String,
                        Optional ByVal parent As Integer = 0, Optional ByVal deleted As Integer = 0, Optional ByVal role As Integer = 0)
        Add("PermissionItem", id, group, Nothing, url, order, parent, 0, deleted)
        Add("PermissionItemName", id, 0, name)
        ' Role defaults to 0, which is the role the page runs under without a login.
        Add("StaffPermission", role, id)
    End Sub

    Private Shared Function Request() As HttpResponseMessage
        Return Http.GetAsync("http://127.0.0.1:8080/framemenu.aspx").Result
    End Function

    ''' <summary>The page's links in page order, each as its text, or as "text|href|target".</summary>
    Private Shared Function Links(Optional ByVal withUrls As Boolean = False) As List(Of String)
        Dim response = Request()
        Assert.Equal(Net.HttpStatusCode.OK, response.StatusCode)
        Dim html = response.Content.ReadAsStringAsync().Result
        ' The pattern only matches href and target in that order, right after "<a". Texts and URLs
        ' stay HTML-encoded. For example, an anchor with no attributes around "Sales" gives
        ' "Sales||".
        Return Regex.Matches(html, "<a(?: href=""([^""]*)"")?(?: target=""([^""]*)"")?[^>]*>([^<]*)</a>").
            Select(Function(m) If(withUrls, m.Groups(3).Value & "|" & m.Groups(1).Value & "|" & m.Groups(2).Value, m.Groups(3).Value)).ToList()
    End Function

    ''' <summary>The feature items among ids that the menu shows.</summary>
    Private Shared Function Features(ByVal ParamArray ids() As Integer) As IEnumerable(Of Integer)
        Dim shown = Links()
        ' With no ids, all of FeatureItems is checked. The result follows the order of ids, not
        ' the order on the page.
        Return If(ids.Length = 0, FeatureItems, ids).Where(Function(id) shown.Contains("F" & id)).ToList()
    End Function

    <Fact>
    Public Sub HomeAndLogoutLinksShowTheTextsOfParam3()
        Assert.Equal({"Home", "Logout"}, Links().Take(2))
    End Sub

    <Fact>
    Public Sub MenuTreeListsGroupsAndItemsInOrderWithTheirUrlsAndTargets()
        ' Group headers have no href or target. Each item URL gains ID, Order and GroupID, after
        ' "?" or, if the URL already has a query, after "&amp;", as with rep.aspx?t=2.
        Assert.Equal({"Sales||", "Summary|rep.aspx?t=2&amp;ID=102&amp;Order=1&amp;GroupID=20|Content",
                      "ยอดขาย Real-Time|sale.aspx?ID=101&amp;Order=2&amp;GroupID=20|_blank", "NoUrl||Content",
                      "Reports||", "Alpha|a.aspx?ID=106&amp;Order=3&amp;GroupID=10|Content", "Features||"},
                     Links(True).Skip(2).Take(7))
    End Sub

    <Fact>
    Public Sub FeaturesSwitchedOffHideTheirItemsAndTheOthersStay()
        ' With every seeded row in place, only 30007 and 22007 stay hidden. Removing the feature
        ' rows then hides the rest.
        Assert.Equal(FeatureItems.Except({30007, 22007}), Features())
        Exec("DELETE FROM ProductLevel")
        ' Property 140's value is kept while all other property values go.
        Exec("DELETE FROM ProgramPropertyValue WHERE PropertyID <> @p0", 140)
        Exec("UPDATE Property SET MultiBranch = @p0", 0)
        Exec("DELETE FROM LinkOtherSystemFeature")
        Assert.Empty(Features())
        Assert.Contains("Summary", Links())
    End Sub

    <Fact>
    Public Sub Item22004IsShownOnlyWithProperty140SetTo2()
        Dim deleted = Function() New MySqlCommand("SELECT Deleted FROM PermissionItem WHERE PermissionItemID = 22004", Cnn).ExecuteScalar()
        ' The page itself rewrites Deleted for 22004. Setting it to 1 first shows that a request
        ' with property 140 at 2 resets it to 0.
        Exec("UPDATE PermissionItem SET Deleted = @p0 WHERE PermissionItemID = @p1", 1, 22004)
        Assert.Contains("F22004", Links())
        Assert.Equal(0, deleted())
        Exec("DELETE FROM ProgramPropertyValue WHERE PropertyID = @p0", 140)
        Assert.DoesNotContain("F22004", Links())
        Assert.Equal(1, deleted())
    End Sub

    <Fact>
    Public Sub MenuShowsOnlyTopLevelItemsOfTheRoleCategoryAndLanguageInGroupsWithAUrl()
        Dim shown = Links()
        ' "Sales-1" is the LangID 1 name of group 20, and "English" is item 106's LangID 1 name.
        For Each hidden In {"NoUrlGroup", "NoUrlItem", "OtherCategory", "OtherCategoryItem", "Deleted", "Child", "OtherRole", "Zeta", "English", "Sales-1"}
            Assert.DoesNotContain(hidden, shown)
        Next
        Assert.Single(shown, "Alpha")
    End Sub

    <Fact>
    Public Sub ProductLevelKeepsTheItemsOfItsFeatures()
        Exec("DELETE FROM ProductLevel")
        ' A single row with these values leaves 15000 as the only one of these four items on the
        ' page. The update at 272 reverses that.
        Add("ProductLevel", 0, 0, 1)
        Assert.Equal({15000}, Features(30001, 527, 15000, 40215))
        Exec("UPDATE ProductLevel SET HasRedeemFeature = @p0, HasBankAccountFeature = @p0, HasCheckerSystem = @p1", 1, 3)
        Assert.Equal({30001, 527, 40215}, Features(30001, 527, 15000, 40215))
    End Sub

    <Fact>
    Public Sub PropertiesOffOrDeletedHideTheirItems()
        ' The first three properties are turned off by value and the other three by Deleted.
        ' Together they should hide all six items.
        Exec("UPDATE ProgramPropertyValue SET PropertyValue = @p0 WHERE PropertyID IN (@p1, @p2, @p3)", 0, 120, 73, 23)
        Exec("UPDATE ProgramProperty SET Deleted = @p0 WHERE PropertyID IN (@p1, @p2, @p3)", 1, 108, 1008, 151)
        Assert.Empty(Features(60037, 40002, 20008, 15146, 15100, 22011))
    End Sub

    <Fact>
    Public Sub LinkedSystemsKeepTheirItems()
        Exec("UPDATE ProgramPropertyValue SET PropertyValue = @p0 WHERE PropertyID = @p1", 0, 120)
        Exec("DELETE FROM LinkOtherSystemFeature WHERE SystemTypeID = @p0", 2)
        Assert.Equal({22005}, Features(22005, 22006, 711))
        Exec("UPDATE LinkOtherSystemFeature SET SystemTypeID = @p0", 2)
        Assert.Equal({22006, 711}, Features(22005, 22006, 711))
        ' Renaming the table makes any query against it fail. The page must still return OK and
        ' hide the three linked items.
        Exec("RENAME TABLE LinkOtherSystemFeature TO LinkOtherSystemFeatureAway")
        Try
            Assert.Empty(Features(22005, 22006, 711))
        Finally
            ' The name is restored even when the assertion fails, because the next test's
            ' constructor deletes from this table.
            Exec("RENAME TABLE LinkOtherSystemFeatureAway TO LinkOtherSystemFeature")
        End Try
    End Sub

    <Fact>
    Public Sub WithoutPermittedItemsTheMenuIsEmptyAndNoFeatureIsRead()
        Exec("DELETE FROM StaffPermission")
        Exec("DELETE FROM Property")
        ' With no permitted items, only the Home and Logout links remain, even though Property is
        ' empty.
        Assert.Equal({"Home", "Logout"}, Links())
    End Sub

    <Fact>
    Public Sub FewerThanTwoLinkTextsFailTheRequest()
        ' This leaves a single LangID 0 text for ParamID 3.
        Exec("DELETE FROM TextParam WHERE TextParamID = @p0", 2)
        Assert.Equal(Net.HttpStatusCode.InternalServerError, Request().StatusCode)
    End Sub
End Class
