' Builds the navigation tree for the signed-in staff member. On first load it reads the home and
' logout captions, toggles one permission item's Deleted flag from a program property, and loads
' the role's top-level menu items. It then prunes those items by licensed features and system
' properties, removes duplicates, and turns each permission group into a Telerik tree root with
' its items as linked children. One MySQL connection is opened in Page_Load, kept in a field,
' passed to or read by the query helpers, and closed in Page_Unload. dtAllMenu is filled once and
' then filtered per group while the tree is built.
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient
Imports BackOfficeClass.Configuration

Partial Public Class FrameMenu
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Replaced by the connection from EstablishConnection on the first load only; on postbacks it
    ''' stays the unopened instance created here, which Page_Unload still closes.
    ''' </summary>
    Dim objCnn As New MySqlConnection
    Dim objDB As New CDBUtil
    Dim GetInfo As New BackOfficeClass.Configuration.CStaffRole
    ''' <summary>
    ''' Holds the pruned, de-duplicated menu rows for the whole request; PrepareDataItem reads it,
    ''' so InitialMenuGroupAndAllMenuDataTable must fill it before any tree node is built.
    ''' </summary>
    Private dtAllMenu As DataTable

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

        ' Because the selector is a constant, the tree always gets the "Default" skin; changing it
        ' to 2–12 picks another skin, and any other value also falls back to "Default".
        Const SkinType As Integer = 1

        Select Case SkinType
            Case 1
                RadTreeView1.Skin = "Default"
            Case 2
                RadTreeView1.Skin = "Web20"
            Case 3
                RadTreeView1.Skin = "Sunset"
            Case 4
                RadTreeView1.Skin = "Forest"
            Case 5
                RadTreeView1.Skin = "Office2007"
            Case 6
                RadTreeView1.Skin = "Outlook"
            Case 7
                RadTreeView1.Skin = "Telerik"
            Case 8
                RadTreeView1.Skin = "Hay"
            Case 9
                RadTreeView1.Skin = "Simple"
            Case 10
                RadTreeView1.Skin = "Web20"
            Case 11
                RadTreeView1.Skin = "WebBlue"
            Case 12
                RadTreeView1.Skin = "Windows7"

            Case Else
                RadTreeView1.Skin = "Default"
        End Select
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' The tree and the query results are built only on the first request; postbacks rely
            ' on the tree view restoring its nodes itself and run no queries here.
            objCnn = objDB.EstablishConnection

            Const HomeParamID As Integer = 3

            Dim dtHome As DataTable
            ' The result must have at least two rows: row 0 supplies the home caption and row 1
            ' the logout caption, so fewer rows throws here.
            dtHome = GetInfo.FrameMenu(HomeParamID, CInt(Session("StaffRole")), CInt(Session("LangID")), CInt(Session("StaffID")), objCnn)
            Text_HomeParam.Text = dtHome.Rows(0)("TextParamValue")
            Text_LogoutParam.Text = dtHome.Rows(1)("TextParamValue")

            ' Runs before the menu query because ListAllMenu keeps only items with Deleted = 0, so
            ' the flag written here decides whether item 22004 can appear at all.
            CheckAndRemoveMenuPermission(objCnn, objDB)

            Call InitialMenuGroupAndAllMenuDataTable()
        End If

    End Sub

    ''' <summary>
    ''' Adds one root node per group, then one child per item of that group taken from dtAllMenu.
    ''' Children link to ExtraUrl, not to the raw item URL.
    ''' </summary>
    Sub GenerateTreeView(ByVal PermissionGroupID As Integer, ByVal PermissionGroupName As String)
        Dim rootNode As New Telerik.Web.UI.RadTreeNode()
        rootNode.Text = PermissionGroupName
        RadTreeView1.Nodes.Add(rootNode)

        Dim dtMenuItem As New DataTable

        PrepareDataItem(PermissionGroupID, dtMenuItem)


        For i As Integer = 0 To dtMenuItem.Rows.Count - 1
            Dim rootNodeSub As New Telerik.Web.UI.RadTreeNode()
            rootNodeSub.Text = dtMenuItem.Rows(i)("PermissionItemName").ToString
            rootNodeSub.NavigateUrl = dtMenuItem.Rows(i)("ExtraUrl").ToString
            rootNodeSub.ForeColor = Drawing.Color.White

            ' The item whose name equals this exact literal opens in a new browser window; every
            ' other item loads into the frame named "Content".
            If dtMenuItem.Rows(i)("PermissionItemName") = "ยอดขาย Real-Time" Then
                rootNodeSub.Target = "_blank"
            Else
                rootNodeSub.Target = "Content"
            End If
            rootNode.Nodes.Add(rootNodeSub)
        Next
    End Sub

    Sub InitialMenuGroupAndAllMenuDataTable()
        Dim dtMenuGroup As New DataTable

        Dim dtItem As DataRow

        ' Items are fetched and filtered before the group list is built, so a group whose items
        ' were all removed gets no tree root.
        dtAllMenu = ListMenuItemBySystemFeature(objCnn, objDB)

        dtMenuGroup.Columns.Clear()
        dtMenuGroup.Columns.Add("PermissionGroupID", System.Type.GetType("System.String"))
        dtMenuGroup.Columns.Add("PermissionGroupName", System.Type.GetType("System.String"))

        Dim PermissionGroupID_B As Integer = 0
        Dim PermissionGroupID As Integer
        ' Collects distinct groups in query order. Only rows with a non-blank URL count, and a
        ' group is added when its ID differs from the previous counted row's. For example, counted
        ' group IDs 5,5,7 yield groups 5 and 7. This relies on ListAllMenu's ordering keeping
        ' equal IDs adjacent. Because the tracker starts at 0, a group with ID 0 is never listed.
        For i As Integer = 0 To dtAllMenu.Rows.Count - 1
            If Not IsDBNull(dtAllMenu.Rows(i)("PermissionItemUrl")) Then
                If Not Trim(dtAllMenu.Rows(i)("PermissionItemUrl")) = "" Then
                    dtItem = dtMenuGroup.NewRow
                    PermissionGroupID = CInt(dtAllMenu.Rows(i)("PermissionGroupID"))
                    If PermissionGroupID_B <> PermissionGroupID Then
                        dtItem.Item(0) = dtAllMenu.Rows(i)("PermissionGroupID")
                        dtItem.Item(1) = dtAllMenu.Rows(i)("PermissionGroupName")
                        dtMenuGroup.Rows.Add(dtItem)
                        PermissionGroupID_B = PermissionGroupID
                    Else
                        PermissionGroupID_B = PermissionGroupID
                    End If
                End If
            End If
        Next

        ' Each group row becomes one root, in the order found above; roots are appended, not
        ' sorted.
        For i As Integer = 0 To dtMenuGroup.Rows.Count - 1
            Call GenerateTreeView(CInt(dtMenuGroup.Rows(i)("PermissionGroupID")), CStr(dtMenuGroup.Rows(i)("PermissionGroupName")))
        Next

    End Sub

    ''' <summary>
    ''' Fills dtItem, which the caller passes in empty, with every dtAllMenu row of one group. Rows
    ''' with a blank or null URL are copied as well, so a listed group can show children that have
    ''' no working link.
    ''' </summary>
    Sub PrepareDataItem(ByVal PermissionGroupID As String, ByRef dtItem As DataTable)
        Dim dtRow As DataRow
        Dim strSearchExpression As String
        Dim drows() As DataRow

        dtItem.Columns.Clear()
        dtItem.Columns.Add("PermissionGroupID", System.Type.GetType("System.String"))
        dtItem.Columns.Add("PermissionGroupName", System.Type.GetType("System.String"))
        dtItem.Columns.Add("PermissionItemID", System.Type.GetType("System.String"))
        dtItem.Columns.Add("PermissionItemUrl", System.Type.GetType("System.String"))
        dtItem.Columns.Add("PermissionItemName", System.Type.GetType("System.String"))
        dtItem.Columns.Add("ExtraUrl", System.Type.GetType("System.String"))

        ' Builds a filter such as "PermissionGroupID=15"; the ID is inserted as text, so it must
        ' be numeric.
        strSearchExpression = "PermissionGroupID=" & PermissionGroupID
        drows = dtAllMenu.Select(strSearchExpression)
        For j As Integer = 0 To drows.Length - 1
            dtRow = dtItem.NewRow
            dtRow(0) = drows(j)("PermissionGroupID")
            dtRow(1) = drows(j)("PermissionGroupName")
            dtRow(2) = drows(j)("PermissionItemID")
            dtRow(3) = drows(j)("PermissionItemUrl")
            dtRow(4) = drows(j)("PermissionItemName")
            ' ExtraUrl appends the item ID, order and group to the URL. With ID 9, order 3 and
            ' group 15, "a.aspx" becomes "a.aspx?ID=9&Order=3&GroupID=15", while "a.aspx?x=1"
            ' becomes "a.aspx?x=1&ID=9&Order=3&GroupID=15". A null URL gives an empty link.
            If Not IsDBNull(drows(j)("PermissionItemUrl")) Then
                If drows(j)("PermissionItemUrl").IndexOf("?") <> -1 Then
                    dtRow(5) = drows(j)("PermissionItemUrl") + "&ID=" + drows(j)("PermissionItemID").ToString & "&Order=" + drows(j)("PermissionItemOrder").ToString & "&GroupID=" + drows(j)("PermissionGroupID").ToString
                Else
                    dtRow(5) = drows(j)("PermissionItemUrl") + "?ID=" + drows(j)("PermissionItemID").ToString & "&Order=" + drows(j)("PermissionItemOrder").ToString & "&GroupID=" + drows(j)("PermissionGroupID").ToString
                End If
            Else
                dtRow(5) = ""
            End If
            dtItem.Rows.Add(dtRow)
        Next
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        objCnn.Close()
    End Sub

    ''' <summary>
    ''' Writes to the database on every first load and so affects all users. If no program-type-1
    ''' row has property 140 set to 2, item 22004 is marked deleted (1); otherwise it is restored
    ''' (0).
    ''' </summary>
    Private Sub CheckAndRemoveMenuPermission(ByVal ObjCnn As MySqlConnection, ByVal ObjDB As CDBUtil)
        Dim dt As DataTable
        Dim SqlCmd As String
        Dim UpPermissionDeleted As Integer

        SqlCmd = "Select * From ProgramPropertyValue Where ProgramTypeID = 1 AND PropertyID = 140 AND  PropertyValue = 2 "

        dt = ObjDB.List(SqlCmd, ObjCnn)
        If dt.Rows.Count = 0 Then
            UpPermissionDeleted = 1
        Else
            UpPermissionDeleted = 0
        End If

        SqlCmd = "Update PermissionItem Set Deleted = " & CStr(UpPermissionDeleted) & " Where PermissionItemID = 22004"
        ObjDB.sqlExecute(SqlCmd, ObjCnn)

    End Sub

    ''' <summary>
    ''' Returns the top-level (parent 0), non-deleted items granted to the staff role through
    ''' StaffPermission, with group and item names in the given language. The constant
    ''' AlreadyProcess column starts at 0 for RemoveRepeatPermissionIDFromDataTable.
    ''' </summary>
    Private Function ListAllMenu(ByVal ObjCnn As MySqlConnection, ByVal ObjDB As CDBUtil, ByVal PermissionCategoryID As Integer, ByVal PermissionItemAssignID As String, ByVal StaffRole As Integer, ByVal LangID As Integer) As DataTable
        Dim SQL As String
        SQL = "SELECT Distinct c.PermissionGroupID,d.PermissionGroupName,e.PermissionItemID, f.PermissionItemName, " & _
              " e.PermissionItemParam, e.PermissionItemUrl, e.PermissionItemOrder, e.PermissionItemIDParent, e.PermissionItemAssign, " & _
              " c.PermissionGroupOrder as PermissionGroupOrder,e.PermissionItemOrder as ItemOrder, 0 as AlreadyProcess " & _
              " FROM  PermissionGroup c INNER JOIN PermissionGroupName d ON c.PermissionGroupID=d.PermissionGroupID " & _
              " INNER JOIN PermissionItem e ON d.PermissionGroupID=e.PermissionGroupID " & _
              " INNER JOIN PermissionItemName f ON e.PermissionItemID=f.PermissionItemID " & _
              " INNER JOIN StaffPermission g ON e.PermissionItemID=g.PermissionItemID "

        SQL = SQL & " WHERE e.Deleted = 0 AND e.PermissionItemIDParent=0"
        ' The assign list is inserted verbatim into IN(...), so it must be a comma-separated list
        ' of values; an empty string skips this filter.
        If PermissionItemAssignID <> "" Then
            SQL = SQL & " AND e.PermissionItemAssign IN(" & PermissionItemAssignID & ")"
        End If
        SQL = SQL & "  AND d.LangID=" & CStr(LangID) & " AND f.LangID=" & CStr(LangID) & "  AND g.StaffRoleID=" & StaffRole
        ' A category of -1 or less skips this filter; the only caller passes 0, so only category 0
        ' is listed.
        If PermissionCategoryID > -1 Then
            SQL = SQL & " AND c.PermissionCategoryID=" & CStr(PermissionCategoryID)
        End If


        ' The group ordering here is what lets the group loop in
        ' InitialMenuGroupAndAllMenuDataTable treat each run of equal group IDs as one group.
        SQL = SQL & " ORDER BY c.PermissionGroupOrder, c.PermissionGroupID, e.PermissionItemOrder, f.PermissionItemName "

        ListAllMenu = ObjDB.List(SQL, ObjCnn)

    End Function

    ''' <summary>
    ''' Loads the role's category-0 menu and removes items tied to features this installation lacks.
    ''' The checks cover ProductLevel flags, program properties, the Property table's MultiBranch
    ''' flag, the staff role and linked systems. Duplicate item IDs are removed last. Every removal
    ''' deletes rows from the same table in place.
    ''' </summary>
    Private Function ListMenuItemBySystemFeature(ByVal ObjCnn As MySqlConnection, ByVal ObjDB As CDBUtil) As DataTable
        Dim dtMenu, dtProduct, dtMultiBranch, dtProperty, dtLinkOtherSys As DataTable
        Dim i As Integer
        Dim SqlCmd, strExceptionCheckerSystem, strExceptionNotCheckerSystem, strRemovePermission As String
        Dim staffRole As Integer
        Dim HasWHInterface As Boolean
        staffRole = CInt(Session("StaffRole"))
        dtMenu = ListAllMenu(ObjCnn, ObjDB, 0, "", staffRole, CInt(Session("LangID")))
        ' With no items there is nothing to prune, and the empty table is returned as is.
        If dtMenu.Rows.Count = 0 Then
            ListMenuItemBySystemFeature = dtMenu
            Exit Function
        End If

        'find product license
        SqlCmd = "Select * From ProductLevel Where HasRedeemFeature <> 0 "
        dtProduct = ObjDB.List(SqlCmd, ObjCnn)
        ' If no product level enables redeem, these items are removed; 622 is listed twice, which
        ' the IN filter treats as one value.
        If dtProduct.Rows.Count = 0 Then
            strRemovePermission = "30001,30002,622,710,30004,622"

            RemoveThesePermissionIDFromDataTable(dtMenu, strRemovePermission)
        End If

        SqlCmd = "Select * From ProductLevel Where HasBankAccountFeature <> 0 "
        dtProduct = ObjDB.List(SqlCmd, ObjCnn)
        If dtProduct.Rows.Count = 0 Then
            strRemovePermission = "527,528"
            RemoveThesePermissionIDFromDataTable(dtMenu, strRemovePermission)
        End If

        'find checker system
        strExceptionCheckerSystem = "15000,15001"
        strExceptionNotCheckerSystem = "40215,40216,40231"

        ' Both lists start as candidates for removal. Any product level with checker type 1 or 2
        ' keeps 15000 and 15001, and type 3 keeps 40215, 40216 and 40231. For example, rows {1, 3}
        ' keep everything, and a lone {3} removes 15000 and 15001. Other type values keep nothing.
        SqlCmd = "Select Distinct HasCheckerSystem From ProductLevel Where HasCheckerSystem <> 0 "
        dtProduct = ObjDB.List(SqlCmd, ObjCnn)
        For i = 0 To dtProduct.Rows.Count - 1
            Dim checkerSystemType As Object
            checkerSystemType = dtProduct.Rows(i)("HasCheckerSystem")
            If checkerSystemType = 2 OrElse checkerSystemType = 1 Then
                strExceptionCheckerSystem = ""
            Else
                If checkerSystemType = 3 Then
                    strExceptionNotCheckerSystem = ""
                End If
            End If
        Next
        If strExceptionCheckerSystem <> "" Or strExceptionNotCheckerSystem <> "" Then
            strRemovePermission = ""
            If strExceptionCheckerSystem <> "" Then
                strRemovePermission = strRemovePermission & strExceptionCheckerSystem & ", "
            End If
            If strExceptionNotCheckerSystem <> "" Then
                strRemovePermission = strRemovePermission & strExceptionNotCheckerSystem & ", "
            End If

            ' Each list was appended with a trailing ", ", so the last two characters are cut
            ' before filtering; for example, "15000,15001, " becomes "15000,15001".
            RemoveThesePermissionIDFromDataTable(dtMenu, Mid(strRemovePermission, 1, Len(strRemovePermission) - 2))
        End If

        'system property
        SqlCmd = "120, 73, 23, 108, 1008, 151"
        ' The six property IDs are fetched in one query and then tested one by one with
        ' IsSystemHasThisProperty under program type 1.
        dtProperty = GetProgramPropertyValueForCheckPermission(SqlCmd)

        ' The item 711 menu stays if either property 120 is set or a linked system of type 2 is
        ' available; both checks below can set this flag.
        HasWHInterface = False
        'check WH
        If Not IsSystemHasThisProperty(dtProperty, 1, 120) Then
            strRemovePermission = "60037,60038,94,105,212,211"
            RemoveThesePermissionIDFromDataTable(dtMenu, strRemovePermission)
        Else
            HasWHInterface = True
        End If

        'check day close
        If Not IsSystemHasThisProperty(dtProperty, 1, 73) Then
            strRemovePermission = "40002"
            RemoveThesePermissionIDFromDataTable(dtMenu, strRemovePermission)
        End If

        'check VAT
        If Not IsSystemHasThisProperty(dtProperty, 1, 23) Then
            strRemovePermission = "20008"
            RemoveThesePermissionIDFromDataTable(dtMenu, strRemovePermission)
        End If

        'check Sale by country
        If Not IsSystemHasThisProperty(dtProperty, 1, 108) Then
            strRemovePermission = "15146,15147,15148"
            RemoveThesePermissionIDFromDataTable(dtMenu, strRemovePermission)
        End If

        'check Bonus by country
        If Not IsSystemHasThisProperty(dtProperty, 1, 1008) Then
            strRemovePermission = "15100,15101"
            RemoveThesePermissionIDFromDataTable(dtMenu, strRemovePermission)
        End If

        'check multi-branch
        SqlCmd = "Select * From Property "
        dtMultiBranch = ObjDB.List(SqlCmd, ObjCnn)

        ' Reads the first row only, so the Property table must contain at least one row.
        If dtMultiBranch.Rows(0)("MultiBranch") = 0 Then
            strRemovePermission = "15105,15108"
            RemoveThesePermissionIDFromDataTable(dtMenu, strRemovePermission)
        End If

        If Not IsSystemHasThisProperty(dtProperty, 1, 151) Then
            strRemovePermission = "22011"
            RemoveThesePermissionIDFromDataTable(dtMenu, strRemovePermission)
        End If

        ' Item 30007 is removed unconditionally, and item 22007 is kept only for staff role 1.
        strRemovePermission = "30007"
        RemoveThesePermissionIDFromDataTable(dtMenu, strRemovePermission)

        If staffRole <> 1 Then
            strRemovePermission = "22007"
            RemoveThesePermissionIDFromDataTable(dtMenu, strRemovePermission)
        End If

        'check if this system has other system is linked
        SqlCmd = "Select * From LinkOtherSystemFeature Where IsAvailable = 1 "
        ' If the query fails, an empty table is used instead, and that empty table leads to both
        ' 22005 and 22006 being removed below.
        Try
            dtLinkOtherSys = ObjDB.List(SqlCmd, ObjCnn)
        Catch ex As Exception
            'In case of upgrade database
            dtLinkOtherSys = New DataTable
        End Try

        If dtLinkOtherSys.Rows.Count = 0 Then
            strRemovePermission = "22005,22006"
        Else
            strRemovePermission = ""
            ' Each linked item is removed when no available row has its system type: 22005 for
            ' type 1 and 22006 for type 2.
            If dtLinkOtherSys.Select("SystemTypeID = 1").Length = 0 Then
                strRemovePermission = strRemovePermission & "22005, "
            End If

            If dtLinkOtherSys.Select("SystemTypeID = 2").Length = 0 Then
                strRemovePermission = strRemovePermission & "22006, "
            Else
                ''Check If staff has CheckerServer or SubSite, don't hide menu linked to BC3SubSite
                HasWHInterface = True
            End If

            If strRemovePermission <> "" Then
                strRemovePermission = Mid(strRemovePermission, 1, Len(strRemovePermission) - 2)
            End If
        End If
        If strRemovePermission <> "" Then
            RemoveThesePermissionIDFromDataTable(dtMenu, strRemovePermission)
        End If

        If Not HasWHInterface Then
            strRemovePermission = "711"
            RemoveThesePermissionIDFromDataTable(dtMenu, strRemovePermission)
        End If

        ' Runs after all removals, so it only has to compare the rows that are left.
        RemoveRepeatPermissionIDFromDataTable(dtMenu)


        ListMenuItemBySystemFeature = dtMenu

    End Function

    ''' <summary>
    ''' Empty input returns at once. Otherwise the argument goes straight into an IN list, so it
    ''' must be comma-separated numeric IDs; spaces after commas are accepted.
    ''' </summary>
    Private Sub RemoveThesePermissionIDFromDataTable(ByRef dtMenu As DataTable, ByVal strRemovePermissionID As String)
        Dim arr() As DataRow
        Dim i As Integer

        If strRemovePermissionID = "" Then Exit Sub



        arr = dtMenu.Select("PermissionItemID IN (" & strRemovePermissionID & ")")
        For i = 0 To arr.Length - 1
            arr(i).Delete()
        Next
        ' Deleted rows are only marked until AcceptChanges removes them, which keeps later Rows
        ' indexing and Select calls from seeing them.
        dtMenu.AcceptChanges()

    End Sub

    ''' <summary>
    ''' For each item ID, it keeps the first row that Select returns and deletes the rest. It then
    ''' marks the kept row through AlreadyProcess so it is not examined again.
    ''' </summary>
    Private Sub RemoveRepeatPermissionIDFromDataTable(ByRef dtMenu As DataTable)
        Dim arrCurrent() As DataRow
        Dim i, j As Integer

        For i = 0 To dtMenu.Rows.Count - 1

            ' The loop bound is fixed when the loop starts, but rows are removed inside it; this
            ' check stops the loop once the index reaches the shrunken row count.
            If i = dtMenu.Rows.Count Then Exit For

            If dtMenu.Rows(i)("AlreadyProcess") = 0 Then
                arrCurrent = dtMenu.Select("PermissionItemID = " & dtMenu.Rows(i)("PermissionItemID"))
                If arrCurrent.Length > 1 Then
                    For j = 1 To arrCurrent.Length - 1
                        arrCurrent(j).Delete()
                    Next
                End If
                ' Commits the deletions before the flag is set, so the table is shorter from this
                ' point and indexes beyond the current row shift down.
                dtMenu.AcceptChanges()
                dtMenu.Rows(i)("AlreadyProcess") = 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the value rows for the listed property IDs whose property definition is not deleted;
    ''' the ID list is inserted verbatim, so it must be comma-separated numbers. It uses the page's
    ''' own connection fields rather than parameters.
    ''' </summary>
    Private Function GetProgramPropertyValueForCheckPermission(ByVal groupOfPropertyID As String) As DataTable
        Dim SQL As String

        SQL = "Select pv.* From ProgramPropertyValue pv, ProgramProperty p Where p.PropertyID IN (" & groupOfPropertyID & ") AND " & _
              " p.PropertyID = pv.PropertyID AND p.ProgramTypeID = pv.ProgramTypeID AND p.Deleted = 0 "

        GetProgramPropertyValueForCheckPermission = objDB.List(SQL, objCnn)
    End Function

    Private Function IsSystemHasThisProperty(ByVal dtProperty As DataTable, ByVal programTypeID As Integer, ByVal propertyID As Integer) As Boolean
        Dim drows() As DataRow
        Dim strSearchExpr As String

        If dtProperty.Rows.Count = 0 Then
            IsSystemHasThisProperty = False
        Else
            ' A property counts only when a row has the given program type and property with a
            ' non-zero value; for example, a row (1, 120, 0) still gives False for property 120.
            strSearchExpr = "ProgramTypeID = " & programTypeID & " AND PropertyValue <> 0 AND PropertyID = " & propertyID
            drows = dtProperty.Select(strSearchExpr)
            If drows.Length = 0 Then
                IsSystemHasThisProperty = False
            Else
                IsSystemHasThisProperty = True
            End If
        End If
    End Function
End Class
