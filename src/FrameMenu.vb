Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports POSMySQL
Imports POSInventoryPOROModule

''' <summary>
''' CLS Generate Menu HTML
''' </summary>
Public Class FrameMenu
    ''' <summary>
    ''' Inventory module helper, created anew on each MenuInventory call from that call's database
    ''' objects, staff ID and language, and used there only to load the document-type lists that
    ''' fill the pop-up dialogs.
    ''' </summary>
    Dim objInv As POSInventoryPOROModule.POSInventoryPOROModule

    ''' <summary>
    ''' Builds the tile-style inventory menu: one section per permission group, plus a run of hidden
    ''' dialog divs appended after the closing container div. Any exception is caught and its text
    ''' is returned in place of the HTML, so callers get a string either way.
    ''' </summary>
    Public Function MenuInventory(ByVal ObjDB As POSControl.CDBUtil, ByVal ObjCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal permissionCategoryID As Integer, ByVal permissionItemAssignID As String, ByVal staffRoleID As Integer, ByVal staffId As Integer, ByVal langID As Integer, ByVal receiveSetting As Integer,
                                      ByVal id_div As String, ByVal class_div As String, ByVal id_ul As String, ByVal class_li As String) As String
        'permissionItemAssignID = 3 is page Inventory management
        Try
            Dim menu As String
            Dim dtGroup As New DataTable
            Dim ParentButtonDialog As String = String.Empty
            Dim strIPAddress As String = ""
            Dim row As DataRow
            Dim i, j As Integer
            ' DefaultInventory must run before ListMenu, because the inventory ID it returns
            ' decides which items ListMenu leaves out. It also goes into every InvId query
            ' parameter.
            Dim isInv As Integer = DefaultInventory(ObjDB, ObjCnn)
            ' Host used to build absolute links to the head-office pages when this site is not
            ' inventory 1.
            strIPAddress = DefaultIPAddressHQ(ObjDB, ObjCnn)
            ' Only this tile menu loads the child-item tables. The other two menu builders work
            ' from top-level items alone.
            Dim parentDTMenuHasPermIDParent As DataTable = ListPermissionItemIdParent(ObjDB, ObjCnn)
            Dim parentDTMenuLinkURLByPermIDParent As DataTable = ListLinkURLPermissionItemIdParent(ObjDB, ObjCnn, staffRoleID, langID)
            ' Uses the overload that takes the inventory ID, so the result also holds the item
            ' that every role sees through the second half of the UNION.
            Dim permissionMenu As DataTable = ListMenu(permissionCategoryID, permissionItemAssignID, staffRoleID, langID, ObjCnn, ObjDB, isInv)

            ' Re-created on every call, so the field holds whatever the latest MenuInventory call
            ' set up.
            objInv = New POSInventoryPOROModule.POSInventoryPOROModule(ObjDB, ObjCnn, staffId, 1, langID)

            ' The four lists are created empty here and filled by the call below. They feed the
            ' per-document-type buttons inside the dialogs.
            Dim requestDocTypeList, transDocTypeList, prepareDocTypeList, roDocTypeList As List(Of DocumentTypeFromTransferGroup_Data)
            requestDocTypeList = New List(Of DocumentTypeFromTransferGroup_Data)
            roDocTypeList = New List(Of DocumentTypeFromTransferGroup_Data)
            transDocTypeList = New List(Of DocumentTypeFromTransferGroup_Data)
            prepareDocTypeList = New List(Of DocumentTypeFromTransferGroup_Data)
            Dim errMsg As String = ""
            objInv.TransferGroup_ListAllTransferGroupDocument(requestDocTypeList, transDocTypeList, roDocTypeList, prepareDocTypeList, errMsg)
            ' Any error reported while loading the lists ends the build, and the error text is
            ' returned in place of the menu HTML.
            If errMsg <> "" Then Return errMsg

            ' Prepare checkdata  
            dtGroup.Columns.Add("PermissionGroupID", Type.GetType("System.String"))
            ' dtGroup gets one row per distinct group that has at least one item with a non-blank
            ' URL. A group whose items all lack a URL gets no section at all.
            dtGroup.Columns.Add("PermissionGroupName", Type.GetType("System.String"))
            ' j holds the last group ID seen. A row is added only when the group ID changes. This
            ' relies on ListMenu ordering rows by group, so equal IDs come next to each other.
            ' Example: groups 4, 4, 7 give rows 4 and 7.
            j = 0
            For i = 0 To permissionMenu.Rows.Count - 1
                If Not IsDBNull(permissionMenu.Rows(i).Item("PermissionItemUrl")) Then
                    If Trim(permissionMenu.Rows(i).Item("PermissionItemUrl")) <> "" Then
                        row = dtGroup.NewRow
                        ' CInt makes the group ID comparable with the integer j, because the
                        ' column value comes back from the query as an Object.
                        Select Case CInt(permissionMenu.Rows(i).Item("PermissionGroupID"))
                            Case j
                                j = permissionMenu.Rows(i).Item("PermissionGroupID")
                            Case Else
                                row(0) = permissionMenu.Rows(i).Item("PermissionGroupID")
                                row(1) = permissionMenu.Rows(i).Item("PermissionGroupName")
                                dtGroup.Rows.Add(row)
                                j = permissionMenu.Rows(i).Item("PermissionGroupID")
                        End Select
                    End If
                End If
            Next

            ' Generate parent menu
            menu = "<div id=" & """" & id_div & """" & ">"
            ' -------------- Call function BuildMenu ---------------------- '
            For j = 0 To dtGroup.Rows.Count - 1
                ' ParentButtonDialog is passed ByRef, so each group appends its dialogs to the
                ' same string across the whole loop.
                menu += (GenerateMenuInventory(dtGroup.Rows(j)("PermissionGroupID"), dtGroup.Rows(j)("PermissionGroupName"), permissionMenu, parentDTMenuHasPermIDParent, parentDTMenuLinkURLByPermIDParent, id_div, id_ul, class_li, langID, ParentButtonDialog, requestDocTypeList, transDocTypeList, prepareDocTypeList, roDocTypeList, isInv, strIPAddress, receiveSetting, staffId, staffRoleID))
            Next
            '-------------------------------------------------- Call function BuildMenu -------------------------- '
            menu += "</div>"
            ' The dialogs go after the menu container, so they stay outside the visible menu. The
            ' popupdialog calls find them by their dialog_ ID.
            menu += ParentButtonDialog
            Return menu
        Catch ex As Exception
            ' The full exception text, stack trace included, is returned in place of markup.
            Return ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Builds a nested list menu: an outer li per group, each holding a ul of its items. It uses
    ''' the overload without the inventory-ID filtering, so no items are excluded by inventory and
    ''' no UNION row is added.
    ''' </summary>
    Public Function MainMenuInventory(ByVal ObjDB As POSControl.CDBUtil, ByVal ObjCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal PermissionCategoryID As Integer, ByVal PermissionItemAssignID As String, ByVal StaffRoleID As Integer, ByVal LangID As Integer,
                                      ByVal class_ul As String, ByVal class_span As String) As String
        'PermissionItemAssignID = 3 is page Inventory management
        Try
            Dim menu As String
            Dim row As DataRow
            Dim dtGroup As New DataTable
            Dim i, j As Integer
            ' Same group-collection pass as MenuInventory. Only items with a non-blank URL make
            ' their group appear, and grouping relies on the query's group ordering.
            Dim permissionMenu As DataTable = ListMenu(PermissionCategoryID, PermissionItemAssignID, StaffRoleID, LangID, ObjCnn, ObjDB)
            ' Prepare checkdata  
            dtGroup.Columns.Add("PermissionGroupID", Type.GetType("System.String"))
            dtGroup.Columns.Add("PermissionGroupName", Type.GetType("System.String"))
            j = 0
            For i = 0 To permissionMenu.Rows.Count - 1
                If Not IsDBNull(permissionMenu.Rows(i).Item("PermissionItemUrl")) Then
                    If Trim(permissionMenu.Rows(i).Item("PermissionItemUrl")) <> "" Then
                        row = dtGroup.NewRow
                        Select Case CInt(permissionMenu.Rows(i).Item("PermissionGroupID"))
                            Case j
                                j = permissionMenu.Rows(i).Item("PermissionGroupID")
                            Case Else
                                row(0) = permissionMenu.Rows(i).Item("PermissionGroupID")
                                row(1) = permissionMenu.Rows(i).Item("PermissionGroupName")
                                dtGroup.Rows.Add(row)
                                j = permissionMenu.Rows(i).Item("PermissionGroupID")
                        End Select
                    End If
                End If
            Next
            ' Generate parent menu
            menu = "<ul class=" & """" & class_ul & """" & ">"
            ' -------------- Call function BuildMenu ---------------------- '
            For j = 0 To dtGroup.Rows.Count - 1
                ' Each call returns one complete li element for the group, nested submenus
                ' included.
                menu += (GenerateMainMenuInventory(dtGroup.Rows(j)("PermissionGroupID"), dtGroup.Rows(j)("PermissionGroupName"), permissionMenu, class_span, LangID))
            Next
            '-------------------------------------------------- Call function BuildMenu -------------------------- '
            menu += "</ul>"
            Return menu
        Catch ex As Exception
            ' On failure the exception text is returned in place of the ul markup.
            Return ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Builds accordion markup: for each group an h3 header followed by a div holding a ul of item
    ''' links. Empty selector arguments leave the matching attribute off entirely.
    ''' </summary>
    Public Function AccordionMenu(ByVal ObjDB As POSControl.CDBUtil, ByVal ObjCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal PermissionCategoryID As Integer, ByVal PermissionItemAssignID As String, ByVal StaffRoleID As Integer, ByVal LangID As Integer,
                                  ByVal IdSelector As String, ByVal ClassSelector As String,
                                  ByVal IdHeader As String, ByVal ClassHeader As String, ByVal ClassIcon As String,
                                  ByVal IdItem As String, ByVal ClassItem As String,
                                  ByVal IdUL As String, ByVal ClassUL As String) As String
        'PermissionItemAssignID = 3 is page Inventory management
        Try
            Dim menu As String
            Dim row As DataRow
            Dim dtGroup As New DataTable
            Dim i, j As Integer
            Dim id As Integer
            ' Same overload as MainMenuInventory, so the result holds only the top-level items
            ' that the role is permitted to see.
            Dim permissionMenu As DataTable = ListMenu(PermissionCategoryID, PermissionItemAssignID, StaffRoleID, LangID, ObjCnn, ObjDB)
            ' Prepare checkdata  
            dtGroup.Columns.Add("PermissionGroupID", Type.GetType("System.String"))
            dtGroup.Columns.Add("PermissionGroupName", Type.GetType("System.String"))
            j = 0
            For i = 0 To permissionMenu.Rows.Count - 1
                If Not IsDBNull(permissionMenu.Rows(i).Item("PermissionItemUrl")) Then
                    If Trim(permissionMenu.Rows(i).Item("PermissionItemUrl")) <> "" Then
                        row = dtGroup.NewRow
                        Select Case CInt(permissionMenu.Rows(i).Item("PermissionGroupID"))
                            Case j
                                j = permissionMenu.Rows(i).Item("PermissionGroupID")
                            Case Else
                                row(0) = permissionMenu.Rows(i).Item("PermissionGroupID")
                                row(1) = permissionMenu.Rows(i).Item("PermissionGroupName")
                                dtGroup.Rows.Add(row)
                                j = permissionMenu.Rows(i).Item("PermissionGroupID")
                        End Select
                    End If
                End If
            Next
            ' Generate parent menu
            menu = "<div"
            ' Attributes are written only when non-empty, so an empty argument gives a bare div
            ' rather than an empty id or class.
            If IdSelector <> "" Then
                menu += " id=" & """" & IdSelector & """"
            End If
            If ClassSelector <> "" Then
                menu += " class=" & """" & ClassSelector & """"
            End If
            menu += ">"
            ' -------------- Call function BuildMenu ---------------------- '
            id = 1
            For j = 0 To dtGroup.Rows.Count - 1
                menu += (GenerateAccordionMenu(id, dtGroup.Rows(j)("PermissionGroupID"), dtGroup.Rows(j)("PermissionGroupName"), permissionMenu, _
                                               IdHeader, ClassHeader, ClassIcon, _
                                               IdItem, ClassItem, _
                                               IdUL, ClassUL))
            Next
            '-------------------------------------------------- Call function BuildMenu -------------------------- '
            menu += "</div>"
            Return menu
        Catch ex As Exception
            ' The exception text is returned in place of the accordion HTML.
            Return ex.ToString()
        End Try
    End Function

#Region "PrivateFunction"
    ''' <summary>
    ''' Rebuilds a comma-separated ID list from only the parts that parse as Integer, trimmed and
    ''' re-printed, so the string can be placed directly inside an SQL IN(...). Example: " 3, x,5"
    ''' becomes "3,5".
    ''' </summary>
    Private Function SafeIdList(ByVal idList As String) As String
        Dim ids As New List(Of String)
        Dim id As Integer
        For Each part As String In idList.Split(","c)
            If Integer.TryParse(Trim(part), id) Then
                ids.Add(id.ToString())
            End If
        Next
        Return String.Join(",", ids)
    End Function

    ''' <summary>
    ''' Loads the top-level menu items for one role and language. The inventory ID decides which
    ''' fixed item IDs are left out. A UNION adds one fixed item with no StaffPermission join, so
    ''' every role gets it.
    ''' </summary>
    Private Function ListMenu(ByVal PermissionCategoryID As Integer, ByVal PermissionItemAssignID As String, ByVal StaffRole As Integer, ByVal LangID As Integer, _
                              ByVal ObjCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal ObjDB As POSControl.CDBUtil, ByVal invID As Integer) As DataTable
        Dim query As String = ""
        query = "SELECT a.PermissionCategoryID,"
        query &= "b.PermissionCategoryNameID,"
        query &= "b.PermissionCategoryName,"
        query &= "c.PermissionGroupID,"
        query &= "d.PermissionGroupNameID,"
        query &= "d.PermissionGroupName,"
        query &= "e.PermissionItemID,"
        query &= " f.PermissionItemNameID,"
        query &= " f.PermissionItemName,"
        query &= " e.PermissionItemParam,"
        query &= " e.PermissionItemUrl,"
        query &= " e.PermissionItemOrder,"
        query &= " e.PermissionItemIDParent,"
        query &= " e.PermissionItemAssign,"
        query &= "a.PermissionCategoryOrder as PermissionCategoryOrder ,"
        query &= "c.PermissionGroupOrder as PermissionGroupOrder,"
        query &= "e.PermissionItemOrder as ItemOrder"
        query &= " FROM PermissionCategory a"
        query &= " INNER JOIN PermissionCategoryName b ON a.PermissionCategoryID=b.PermissionCategoryID"
        query &= " INNER JOIN PermissionGroup c ON a.PermissionCategoryID=c.PermissionCategoryID"
        query &= " INNER JOIN PermissionGroupName d ON c.PermissionGroupID=d.PermissionGroupID"
        query &= " INNER JOIN PermissionItem e ON d.PermissionGroupID=e.PermissionGroupID"
        query &= " INNER JOIN PermissionItemName f ON e.PermissionItemID=f.PermissionItemID"
        query &= " INNER JOIN StaffPermission g ON e.PermissionItemID=g.PermissionItemID"

        ' PermissionItemIDParent=0 keeps only top-level items. Child items are loaded separately,
        ' by ListLinkURLPermissionItemIdParent.
        query &= " WHERE e.Deleted = 0 AND e.PermissionItemIDParent=0"
        ' An empty assign list applies no filter on PermissionItemAssign.
        If PermissionItemAssignID <> "" Then
            query &= " AND e.PermissionItemAssign IN(" & SafeIdList(PermissionItemAssignID) & ")"
        End If
        ' The language filter is applied to all three name tables. An item is dropped if its
        ' category, group or item name has no row in that language.
        query &= " AND b.LangID=" & LangID
        query &= " AND d.LangID=" & LangID
        query &= " AND f.LangID=" & LangID
        query &= " AND g.StaffRoleID=" & StaffRole
        ' Any value of -1 or less means all categories.
        If PermissionCategoryID > -1 Then
            query &= " AND a.PermissionCategoryID=" & PermissionCategoryID
        End If

        ' Inventory 1 excludes one fixed item. Every other inventory excludes two.
        If invID <> 1 Then
            query &= " AND  e.PermissionItemID Not In(15068,15069)"
        Else
            query &= " AND  e.PermissionItemID Not In(15069)"
        End If

        ' The second SELECT has no StaffPermission join and no category filter, so its single item
        ' appears whatever the role and category. UNION without ALL merges it with an identical
        ' row from the first half.
        query &= " UNION "
        query &= "SELECT a.PermissionCategoryID,"
        query &= "b.PermissionCategoryNameID,"
        query &= "b.PermissionCategoryName,"
        query &= "c.PermissionGroupID,"
        query &= "d.PermissionGroupNameID,"
        query &= "d.PermissionGroupName,"
        query &= "e.PermissionItemID,"
        query &= " f.PermissionItemNameID,"
        query &= " f.PermissionItemName,"
        query &= " e.PermissionItemParam,"
        query &= " e.PermissionItemUrl,"
        query &= " e.PermissionItemOrder,"
        query &= " e.PermissionItemIDParent,"
        query &= " e.PermissionItemAssign,"
        query &= "a.PermissionCategoryOrder as PermissionCategoryOrder ,"
        query &= "c.PermissionGroupOrder as PermissionGroupOrder,"
        query &= "e.PermissionItemOrder as ItemOrder"
        query &= " FROM PermissionCategory a"
        query &= " INNER JOIN PermissionCategoryName b ON a.PermissionCategoryID=b.PermissionCategoryID"
        query &= " INNER JOIN PermissionGroup c ON a.PermissionCategoryID=c.PermissionCategoryID"
        query &= " INNER JOIN PermissionGroupName d ON c.PermissionGroupID=d.PermissionGroupID"
        query &= " INNER JOIN PermissionItem e ON d.PermissionGroupID=e.PermissionGroupID"
        query &= " INNER JOIN PermissionItemName f ON e.PermissionItemID=f.PermissionItemID"

        query &= " WHERE e.Deleted = 0 AND e.PermissionItemIDParent=0"
        If PermissionItemAssignID <> "" Then
            query &= " AND e.PermissionItemAssign IN(" & SafeIdList(PermissionItemAssignID) & ")"
        End If
        query &= " AND b.LangID=" & LangID
        query &= " AND d.LangID=" & LangID
        query &= " AND f.LangID=" & LangID
        query &= " AND  e.PermissionItemID =15098"

        ' ORDER BY applies to the whole UNION result, so it uses the output aliases rather than
        ' table-qualified columns. Rows come out ordered by category, then group, then item, which
        ' the group collection in the callers relies on.
        query &= " ORDER BY PermissionCategoryOrder,PermissionGroupOrder,ItemOrder"
        Return ObjDB.List(query, ObjCnn)
    End Function
    ''' <summary>
    ''' Overload without inventory filtering or the UNION, so items come only from the role's
    ''' StaffPermission rows. With no UNION, it can order by table columns directly.
    ''' </summary>
    Private Function ListMenu(ByVal PermissionCategoryID As Integer, ByVal PermissionItemAssignID As String, ByVal StaffRole As Integer, ByVal LangID As Integer, _
                              ByVal ObjCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal ObjDB As POSControl.CDBUtil) As DataTable
        Dim query As String = ""
        query = "SELECT a.PermissionCategoryID,"
        query &= "b.PermissionCategoryNameID,"
        query &= "b.PermissionCategoryName,"
        query &= "c.PermissionGroupID,"
        query &= "d.PermissionGroupNameID,"
        query &= "d.PermissionGroupName,"
        query &= "e.PermissionItemID,"
        query &= " f.PermissionItemNameID,"
        query &= " f.PermissionItemName,"
        query &= " e.PermissionItemParam,"
        query &= " e.PermissionItemUrl,"
        query &= " e.PermissionItemOrder,"
        query &= " e.PermissionItemIDParent,"
        query &= " e.PermissionItemAssign"
        query &= " FROM PermissionCategory a"
        query &= " INNER JOIN PermissionCategoryName b ON a.PermissionCategoryID=b.PermissionCategoryID"
        query &= " INNER JOIN PermissionGroup c ON a.PermissionCategoryID=c.PermissionCategoryID"
        query &= " INNER JOIN PermissionGroupName d ON c.PermissionGroupID=d.PermissionGroupID"
        query &= " INNER JOIN PermissionItem e ON d.PermissionGroupID=e.PermissionGroupID"
        query &= " INNER JOIN PermissionItemName f ON e.PermissionItemID=f.PermissionItemID"
        query &= " INNER JOIN StaffPermission g ON e.PermissionItemID=g.PermissionItemID"

        query &= " WHERE e.Deleted = 0 AND e.PermissionItemIDParent=0"
        If PermissionItemAssignID <> "" Then
            query &= " AND e.PermissionItemAssign IN(" & SafeIdList(PermissionItemAssignID) & ")"
        End If
        query &= " AND b.LangID=" & LangID
        query &= " AND d.LangID=" & LangID
        query &= " AND f.LangID=" & LangID
        query &= " AND g.StaffRoleID=" & StaffRole
        If PermissionCategoryID > -1 Then
            query &= " AND a.PermissionCategoryID=" & PermissionCategoryID
        End If
        query &= " ORDER BY a.PermissionCategoryOrder,c.PermissionGroupOrder,e.PermissionItemOrder"
        Return ObjDB.List(query, ObjCnn)
    End Function

    Private Function ListPermissionItemIdParent(ByVal objDB As POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection) As DataTable
        ' Parent IDs of every non-deleted child item assigned to 3. It is not filtered by role or
        ' language.
        Dim query As String = "SELECT DISTINCT PermissionItemIDParent FROM PermissionItem WHERE Deleted =0 AND PermissionItemIDParent >0 AND PermissionItemAssign=3"
        Return objDB.List(query, objCnn)
    End Function
    ''' <summary>
    ''' Loads the child items (parent above 0, assign 3) with their names in the given language,
    ''' limited to items the role has in StaffPermission. GenerateMenuInventory filters this table
    ''' by PermissionItemIDParent to fill a parent's dialog.
    ''' </summary>
    Private Function ListLinkURLPermissionItemIdParent(ByVal objDB As POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal staffRoleId As Integer, ByVal langId As Integer) As DataTable
        Dim query As String = "SELECT * FROM PermissionItem a, PermissionItemName b ,StaffPermission c "
        query &= " WHERE(a.PermissionItemID = b.PermissionItemID)"
        query &= " AND a.Deleted =0 "
        query &= " AND a.PermissionItemIDParent >0 "
        query &= " AND a.PermissionItemAssign=3"
        query &= " AND b.LangID=" & langId
        query &= " AND a.PermissionItemID=c.PermissionItemID"
        query &= " AND c.StaffRoleID=" & staffRoleId
        Return objDB.List(query, objCnn)
    End Function

#Region "GenerateMenu"
    ''' <summary>
    ''' Renders one group section and adds to parentButton any dialogs its items open. Items in a
    ''' fixed ID set become dialog launchers. All others become buttons that open a tab directly or
    ''' log out.
    ''' </summary>
    Private Function GenerateMenuInventory(ByVal permissionGroupID As Integer, ByVal permissionGroupName As String, ByVal dtData As DataTable, _
                                            ByVal dtParentData As DataTable, ByVal dtParentURL As DataTable, _
                                            ByVal id_div As String, ByVal id_ul As String, ByVal class_li As String, _
                                            ByVal langID As Integer, ByRef parentButton As String, _
                                            ByVal requestDocumentTypeList As List(Of DocumentTypeFromTransferGroup_Data), _
                                            ByVal transferDocumentTypeList As List(Of DocumentTypeFromTransferGroup_Data), _
                                            ByVal prepareDocumentTypeList As List(Of DocumentTypeFromTransferGroup_Data), _
                                            ByVal roTransferDocumentTypeList As List(Of DocumentTypeFromTransferGroup_Data), _
                                            ByVal isInv As Integer, ByVal strIPAddress As String, ByVal ReceiveSetting As Integer, _
                                            ByVal staffId As Integer, ByVal staffRoleId As Integer) As String
        Dim selectStr As String = ""
        Dim itemIndex As Integer
        Dim findRows As DataRow()
        Dim i, j As Integer
        Dim HTML, actionPage, url, langCode As String
        ' Bold group title followed by a full-width bottom-border divider.
        HTML = "<div style=" & """" & "font-weight:bold; font-size:12px;" & """" & ">" & permissionGroupName & "</div>"
        HTML &= "<div style=" & """" & "clear: both; width:100%; height: 1px; border-bottom:#ccc 1px solid;" & """" & ">&nbsp;</div>"
        Dim menuList As New DataTable
        Dim imagePath As String = ""
        langCode = ""
        url = ""
        actionPage = ""
        ' Only language IDs 1 and 2 map to a code. Any other leaves langCode empty, so links carry
        ' an empty LangID.
        If langID = 1 Then
            langCode = "en"
        ElseIf langID = 2 Then
            langCode = "th"
        End If
        ' menuList gets every row of this group, including rows without a URL, with ExtraUrl
        ' already built.
        Call PrepareDataItem(permissionGroupID, menuList, dtData)

        For itemIndex = 0 To menuList.Rows.Count - 1
            ' The icon path comes from the item ID, so each item needs a PNG of that name under
            ' images/icon.
            imagePath = "images/icon/" & menuList.Rows(itemIndex).Item("PermissionItemID") & ".png"
            ' A clearing div before the sixth item (index 5) pushes it, and the items after it,
            ' onto a new row.
            If itemIndex = 5 Then
                HTML &= "<div style=" & """" & "clear: both; width:100%;" & """" & ">&nbsp;</div>"
            End If
            ' These item IDs open a dialog instead of a tab. Each ID needs a matching Case below,
            ' or the Case Else child lookup, to fill its dialog.
            If menuList.Rows(itemIndex).Item("PermissionItemID") = 15046 Or menuList.Rows(itemIndex).Item("PermissionItemID") = 15047 Or menuList.Rows(itemIndex).Item("PermissionItemID") = 15048 _
                Or menuList.Rows(itemIndex).Item("PermissionItemID") = 15068 Or menuList.Rows(itemIndex).Item("PermissionItemID") = 15050 Or menuList.Rows(itemIndex).Item("PermissionItemID") = 15058 _
                Or menuList.Rows(itemIndex).Item("PermissionItemID") = 15066 Or menuList.Rows(itemIndex).Item("PermissionItemID") = 15079 Then
                HTML &= "<div style=" & """" & "float:left; width:70px; margin:10px;" & """" & ">"
                HTML &= "<div>"
                ' The onclick target dialog_<ID> must match the id of the hidden div written into
                ' parentButton just below.
                HTML &= "<button style=" & """" & "width:70px; height:70px;" & """" & " type=" & """" & "button" & """" & " onclick=" & """" & "popupdialog('" & "dialog_" & menuList.Rows(itemIndex).Item("PermissionItemID") & "');" & """" & ">"
                HTML &= "<img src=" & """" & imagePath & """" & " style=" & """" & "border:none;" & """" & " />"
                HTML &= "</button>"
                HTML &= "</div>"
                HTML &= "<div style=" & """" & "text-align:center" & """" & ">"
                HTML &= "<span>" & menuList.Rows(itemIndex).Item("PermissionItemName") & "</span>"
                HTML &= "</div>"
                HTML &= "</div>"

                ' The hidden dialog div takes the item name as its title. It is closed at the end
                ' of this branch, after the Select Case has added the child buttons.
                parentButton &= " <div id=" & """" & "dialog_" & menuList.Rows(itemIndex).Item("PermissionItemID") & """" & " title=" & """" & menuList.Rows(itemIndex).Item("PermissionItemName") & """" & " style=" & """" & "display:none;" & """" & ">"
                Select Case menuList.Rows(itemIndex).Item("PermissionItemID")
                    Case 15047

                        ' One button per transfer document type. The type's ID goes into the
                        ' DocTrnasferTypeID parameter, and all buttons share the parent item's tab
                        ' key and icon.
                        For i = 0 To transferDocumentTypeList.Count - 1
                            actionPage = "&DocTrnasferTypeID=" & transferDocumentTypeList(i).DocumentTypeID & "&InvId=" & isInv
                            url = "Inventory/TransferDocument.aspx?LangID=" & langCode
                            parentButton &= "<div style=" & """" & "float:left; width:70px; margin:10px;" & """" & ">"
                            parentButton &= "<div>"
                            ' addTab takes the tab key, the label and the URL. Here the URL is the
                            ' base page with actionPage appended, which already starts with &.
                            parentButton &= "<button style=" & """" & "width:70px; height:70px;" & """" & " type=" & """" & "button" & """" & " onclick=" & """" & "addTab('#t" & menuList.Rows(itemIndex).Item("PermissionItemID") & "','" & transferDocumentTypeList(i).DocumentTypeName & "','" & url & actionPage & "');" & """" & ">"
                            parentButton &= "<img src=" & """" & imagePath & """" & " style=" & """" & "border:none;" & """" & " />"
                            parentButton &= "</button>"
                            parentButton &= "</div>"
                            parentButton &= "<div style=" & """" & "text-align:center" & """" & ">"
                            parentButton &= "<span>" & transferDocumentTypeList(i).DocumentTypeName & "</span>"
                            parentButton &= "</div>"
                            parentButton &= "</div>"
                        Next

                    Case 15079
                        ' One button per entry in the RO list. ReceiveSetting 1 chooses the
                        ' compare page. Any other value chooses the plain receive page.
                        For j = 0 To roTransferDocumentTypeList.Count - 1
                            actionPage = "&DocReceiveTypeId=" & roTransferDocumentTypeList(j).DocumentTypeID & "&InvId=" & isInv
                            If ReceiveSetting = 1 Then
                                url = "Inventory/ReceiveCompareFromTransfer.aspx?LangID=" & langCode
                            Else
                                url = "Inventory/ReceiveFromTransfer.aspx?LangID=" & langCode
                            End If

                            parentButton &= "<div style=" & """" & "float:left; width:70px; margin:10px;" & """" & ">"
                            parentButton &= "<div>"
                            parentButton &= "<button style=" & """" & "width:70px; height:70px;" & """" & " type=" & """" & "button" & """" & " onclick=" & """" & "addTab('#t" & menuList.Rows(itemIndex).Item("PermissionItemID") & "','" & roTransferDocumentTypeList(j).DocumentTypeName & "','" & url & actionPage & "');" & """" & ">"
                            parentButton &= "<img src=" & """" & imagePath & """" & " style=" & """" & "border:none;" & """" & " />"
                            parentButton &= "</button>"
                            parentButton &= "</div>"
                            parentButton &= "<div style=" & """" & "text-align:center" & """" & ">"
                            parentButton &= "<span>" & roTransferDocumentTypeList(j).DocumentTypeName & "</span>"
                            parentButton &= "</div>"
                            parentButton &= "</div>"
                        Next

                    Case 15048
                        ' One button per request document type. InvId goes into url here rather
                        ' than into actionPage, so it appears once in both the local and the
                        ' head-office form.
                        For i = 0 To requestDocumentTypeList.Count - 1
                            actionPage = "&DocRequestTypeID=" & requestDocumentTypeList(i).DocumentTypeID
                            If isInv = 1 Then
                                url = "Inventory/RequestDocument.aspx?LangID=" & langCode & "&InvId=" & isInv
                            Else
                                ' The head-office link is absolute and also carries LinkAction,
                                ' staffId and staffRoleId, which the local link does not.
                                url = "http://" & strIPAddress & "/promiseinventory/Inventory/RequestDocument.aspx?LangID=" & langCode & "&LinkAction=1&staffId=" & staffId & "&staffRoleId=" & staffRoleId & "&InvId=" & isInv
                            End If

                            parentButton &= "<div style=" & """" & "float:left; width:70px; margin:10px;" & """" & ">"
                            parentButton &= "<div>"
                            parentButton &= "<button style=" & """" & "width:70px; height:70px;" & """" & " type=" & """" & "button" & """" & " onclick=" & """" & "addTab('#t" & menuList.Rows(itemIndex).Item("PermissionItemID") & "','" & requestDocumentTypeList(i).DocumentTypeName & "','" & url & actionPage & "');" & """" & ">"
                            parentButton &= "<img src=" & """" & imagePath & """" & " style=" & """" & "border:none;" & """" & " />"
                            parentButton &= "</button>"
                            parentButton &= "</div>"
                            parentButton &= "<div style=" & """" & "text-align:center" & """" & ">"
                            parentButton &= "<span>" & requestDocumentTypeList(i).DocumentTypeName & "</span>"
                            parentButton &= "</div>"
                            parentButton &= "</div>"
                        Next

                    Case 15068
                        ' This dialog loops over the request document-type list. Each label gets a
                        ' fixed Thai prefix in both the button call and the caption.
                        For i = 0 To requestDocumentTypeList.Count - 1
                            actionPage = "&DocPackingTypeId=" & requestDocumentTypeList(i).DocumentTypeID & "&InvId=" & isInv
                            url = "Inventory/PackingManagement.aspx?LangID=" & langCode
                            parentButton &= "<div style=" & """" & "float:left; width:70px; margin:10px;" & """" & ">"
                            parentButton &= "<div>"
                            parentButton &= "<button style=" & """" & "width:70px; height:70px;" & """" & " type=" & """" & "button" & """" & " onclick=" & """" & "addTab('#t" & menuList.Rows(itemIndex).Item("PermissionItemID") & "','รอบเตรียม" & requestDocumentTypeList(i).DocumentTypeName & "','" & url & actionPage & "');" & """" & ">"
                            parentButton &= "<img src=" & """" & imagePath & """" & " style=" & """" & "border:none;" & """" & " />"
                            parentButton &= "</button>"
                            parentButton &= "</div>"
                            parentButton &= "<div style=" & """" & "text-align:center" & """" & ">"
                            parentButton &= "<span>" & "รอบเตรียม" & requestDocumentTypeList(i).DocumentTypeName & "</span>"
                            parentButton &= "</div>"
                            parentButton &= "</div>"
                        Next
                    Case Else
                        ' For the other dialog items, the buttons are the child items whose
                        ' PermissionItemIDParent equals this item's ID, taken from the
                        ' role-filtered child table.
                        selectStr = "PermissionItemIDParent=" & menuList.Rows(itemIndex).Item("PermissionItemID")
                        findRows = dtParentURL.Select(selectStr)

                        For j = 0 To (findRows.Length) - 1
                            ' url is reset for each child, so a child with a null URL gets an
                            ' empty link rather than the previous child's.
                            url = ""
                            If Not IsDBNull(findRows(j).Item("PermissionItemUrl")) Then
                                ' Chooses & or ? depending on whether the stored URL already has a
                                ' query string. Example: "a.aspx?x=1" becomes
                                ' "a.aspx?x=1&LangID=en&InvId=2".
                                If (findRows(j).Item("PermissionItemUrl").IndexOf("?") <> -1) Then
                                    url = findRows(j).Item("PermissionItemUrl") + "&LangID=" & langCode & "&InvId=" & isInv
                                Else
                                    url = findRows(j).Item("PermissionItemUrl") + "?LangID=" & langCode & "&InvId=" & isInv
                                End If
                            End If
                            parentButton &= "<div style=" & """" & "float:left; width:70px; margin:10px;" & """" & ">"
                            parentButton &= "<div>"
                            parentButton &= "<button style=" & """" & "width:70px; height:70px;" & """" & " type=" & """" & "button" & """" & " onclick=" & """" & "addTab('#t" & findRows(j).Item("PermissionItemID") & "','" & findRows(j).Item("PermissionItemName") & "','" & url & "');" & """" & ">"
                            ' Child buttons use their own ID for the icon and tab key, not the
                            ' parent's.
                            parentButton &= "<img src=" & """" & "images/icon/" & findRows(j).Item("PermissionItemID") & ".png" & """" & " style=" & """" & "border:none;" & """" & " />"
                            parentButton &= "</button>"
                            parentButton &= "</div>"
                            parentButton &= "<div style=" & """" & "text-align:center" & """" & ">"
                            parentButton &= "<span>" & findRows(j).Item("PermissionItemName") & "</span>"
                            parentButton &= "</div>"
                            parentButton &= "</div>"
                        Next
                End Select
                parentButton &= "</div>"
                ' A clearing div after each dialog stops floated tiles from spilling into whatever
                ' follows in the dialog string.
                parentButton &= "<div style=" & """" & "clear: both; width:100%;" & """" & ">&nbsp;</div>"
            Else
                HTML &= "<div style=" & """" & "float:left; width:70px; margin:10px;" & """" & ">"
                HTML &= "<div>"
                If menuList.Rows(itemIndex).Item("PermissionItemID") = 15097 Then 'button new document of inventory
                    If isInv = 1 Then 'head office inventory opens the local page, otherwise the page on the head office server
                        url = "Inventory/PODocumentFromSelectBatch.aspx?LangID=" & langCode & "&staffId=" & staffId & "&staffRoleId=" & staffRoleId & "&InvId=" & isInv
                    Else
                        url = "http://" & strIPAddress & "/promiseinventory/Inventory/PODocumentFromSelectBatch.aspx?LangID=" & langCode & "&LinkAction=1&staffId=" & staffId & "&staffRoleId=" & staffRoleId & "&InvId=" & isInv
                    End If
                    HTML &= "<button style=" & """" & "width:70px; height:70px;" & """" & " type=" & """" & "button" & """" & " onclick=" & """" & "addTab('#t" & menuList.Rows(itemIndex).Item("PermissionItemID") & "','" & menuList.Rows(itemIndex).Item("PermissionItemName") & "','" & url & "');" & """" & ">"
                ElseIf menuList.Rows(itemIndex).Item("PermissionItemID") = 15098 Then
                    ' This item's button runs Logout() instead of opening a tab, so it needs no
                    ' URL.
                    HTML &= "<button style=" & """" & "width:70px; height:70px;" & """" & " type=" & """" & "button" & """" & " onclick=" & """" & "Logout();" & """" & ">"
                Else
                    ' ExtraUrl always already has a query string from PrepareDataItem, so the
                    ' extra parameters start with &.
                    HTML &= "<button style=" & """" & "width:70px; height:70px;" & """" & " type=" & """" & "button" & """" & " onclick=" & """" & "addTab('#t" & menuList.Rows(itemIndex).Item("PermissionItemID") & "','" & menuList.Rows(itemIndex).Item("PermissionItemName") & "','" & menuList.Rows(itemIndex).Item("ExtraUrl") & "&LangID=" & langCode & "&InvId=" & isInv & "');" & """" & ">"
                End If
                HTML &= "<img src=" & """" & imagePath & """" & " style=" & """" & "border:none;" & """" & " />"
                HTML &= "</button>"
                HTML &= "</div>"
                HTML &= "<div style=" & """" & "text-align:center" & """" & ">"
                HTML &= "<span>" & menuList.Rows(itemIndex).Item("PermissionItemName") & "</span>"
                HTML &= "</div>"
                HTML &= "</div>"
            End If
        Next
        ' A final clearing div keeps the floated tiles inside this group's section.
        HTML &= "<div style=" & """" & "clear: both; height: 1px;" & """" & ">&nbsp;</div>"
        Return HTML
    End Function

    ''' <summary>
    ''' Renders one group as an li containing a ul of item links. One fixed item ID gets a nested
    ''' submenu of three receipt links, whose labels follow LangID.
    ''' </summary>
    Private Function GenerateMainMenuInventory(ByVal PermissionGroupID As Integer, ByVal PermissionGroupName As String, ByVal DtData As DataTable, ByVal classSpan As String, ByVal LangID As Integer) As String
        Dim HTML As String = ""
        Dim langCode, linkReceiveFromPO, linkReceiveFromOrder, linkReceiveFromTransfer As String
        langCode = ""
        linkReceiveFromPO = ""
        linkReceiveFromOrder = ""
        linkReceiveFromTransfer = ""
        ' For language IDs other than 1 and 2, the labels and langCode stay empty, so the receipt
        ' links render with no text.
        If LangID = 1 Then
            linkReceiveFromPO = "Receive From PO"
            linkReceiveFromOrder = "Receive From Order"
            linkReceiveFromTransfer = "Receive From Transfer"
            langCode = "en"
        ElseIf LangID = 2 Then
            linkReceiveFromPO = "เอกสารรับจากสั่งซื้อ"
            linkReceiveFromOrder = "เอกสารการรับตรง"
            linkReceiveFromTransfer = "เอกสารรับจากการโอนสินค้า"
            langCode = "th"
        End If
        ' This li stays open until after the item list is appended, so the group's ul nests inside
        ' it.
        HTML &= "<li><a href=" & """" & "#" & """" & "><span class=" & """" & classSpan & """" & "></span>" & PermissionGroupName & "</a>"
        ' ============================= Prepare Data Item ============================ '
        Dim dtItem As New DataTable
        Call PrepareDataItem(PermissionGroupID, dtItem, DtData)

        HTML &= "<ul>"
        Dim i As Integer
        For i = 0 To dtItem.Rows.Count - 1
            If dtItem.Rows(i).Item("PermissionItemID") = 15046 Then
                ' The li for this item stays open so the receipt submenu nests inside it. The
                ' "</ul></li>" below closes both.
                HTML &= "<li><a href=" & """" & dtItem.Rows(i).Item("ExtraUrl") & "&LangID=" & langCode & """" & "><span class=" & """" & classSpan & """" & "></span>" & dtItem.Rows(i).Item("PermissionItemName") & "</a>"
                HTML &= "<ul>"
                HTML &= "<li><span class=" & """" & classSpan & """" & "></span><a href=" & """" & "Inventory/ReceiptFormPO.aspx?LangID=" & langCode & """" & ">" & linkReceiveFromOrder & "</a></li>"
                HTML &= "<li><span class=" & """" & classSpan & """" & "></span><a href=" & """" & "Inventory/ReceiptFormPO.aspx?LangID=" & langCode & """" & ">" & linkReceiveFromPO & "</a></li>"
                HTML &= "<li><span class=" & """" & classSpan & """" & "></span><a href=" & """" & "Inventory/ReceiptFormTransfer.aspx?LangID=" & langCode & """" & ">" & linkReceiveFromTransfer & "</a></li>"
                HTML &= "</ul></li>"
            Else
                ' LangID is appended with &, which relies on ExtraUrl already holding the ? that
                ' PrepareDataItem adds.
                HTML &= "<li><a href=" & """" & dtItem.Rows(i).Item("ExtraUrl") & "&LangID=" & langCode & """" & "><span class=" & """" & classSpan & """" & "></span>" & dtItem.Rows(i).Item("PermissionItemName") & "</a></li>"
            End If
        Next
        HTML &= "</ul>"
        HTML &= "</li>"
        Return HTML
    End Function
    ''' <summary>
    ''' Renders one accordion pane. ID is ByRef, so the running tab number stays in sync with the
    ''' caller across groups.
    ''' </summary>
    Private Function GenerateAccordionMenu(ByRef ID As Integer, ByVal PermissionGroupID As Integer, ByVal PermissionGroupName As String, ByVal DtData As DataTable, _
                                          ByVal IDHeader As String, ByVal ClassHeader As String, ByVal ClassIcon As String, _
                                          ByVal IDItem As String, ByVal ClassItem As String, _
                                          ByVal ULID As String, ByVal ULClass As String) As String
        Dim HTML As String
        HTML = "<h3"
        If IDHeader <> "" Then HTML = HTML & " id=" & """" & IDHeader & """"
        If ClassHeader <> "" Then HTML = HTML & " class=" & """" & ClassHeader & """"
        HTML = HTML & ">"
        ' The icon span is written self-closing inside the h3, before the group link.
        If ClassIcon <> "" Then HTML = HTML & "<span class=" & """" & ClassIcon & """" & "/>"
        HTML = HTML & "<a href=" & """" & "#" & """" & ">" & PermissionGroupName & "</a></h3>"
        ' ============================= Prepare Data Item ============================ '
        Dim dtItem As New DataTable
        Call PrepareDataItem(PermissionGroupID, dtItem, DtData)

        HTML = HTML & "<div"
        If IDItem <> "" Then HTML = HTML & " id=" & """" & IDItem & """"
        If ClassItem <> "" Then HTML = HTML & " class=" & """" & ClassItem & """"
        HTML = HTML & ">"
        HTML = HTML & "<ul"
        If ULID <> "" Then HTML = HTML & " id=" & """" & ULID & """"
        If ULClass <> "" Then HTML = HTML & " class=" & """" & ULClass & """"
        HTML = HTML & ">"

        Dim i As Integer
        For i = 0 To dtItem.Rows.Count - 1
            ' This addTab call passes a number, the URL and the name, in that order. The tile menu
            ' passes a '#t' key, the name and the URL.
            HTML = HTML & "<li><a href=" & """" & "#" & """" & " onclick=" & """" & "addTab(" & ID & ", '" & dtItem.Rows(i).Item("ExtraUrl") & "', '" & dtItem.Rows(i).Item("PermissionItemName") & "');" & """" & " > " & _
            dtItem.Rows(i).Item("PermissionItemName") & "</a></li>"
            ' Raised once per item, so every link in the whole accordion gets a distinct number.
            ID = ID + 1
        Next

        HTML = HTML & "</ul>"
        HTML = HTML & "</div>"
        Return HTML
    End Function
#End Region
    ''' <summary>
    ''' Adds the six columns to dtItem and copies into it every row of displayTable for the group.
    ''' The table passed in must have no columns yet, or adding the same names again throws.
    ''' ExtraUrl is the stored URL plus ID, Order and GroupID parameters.
    ''' </summary>
    Private Sub PrepareDataItem(ByVal PermissionGroupID As String, ByRef dtItem As DataTable, ByVal displayTable As DataTable)
        ' ============================= Prepare Data Item ============================ '
        dtItem.Columns.Add("PermissionGroupID", Type.GetType("System.String"))
        dtItem.Columns.Add("PermissionGroupName", Type.GetType("System.String"))
        dtItem.Columns.Add("PermissionItemID", Type.GetType("System.String"))
        dtItem.Columns.Add("PermissionItemUrl", Type.GetType("System.String"))
        dtItem.Columns.Add("PermissionItemName", Type.GetType("System.String"))
        dtItem.Columns.Add("ExtraUrl", Type.GetType("System.String"))

        Dim row As DataRow
        ' The filter compares PermissionGroupID with the number passed in, and the matching rows
        ' keep the table's order.
        Dim selectStr As String = "PermissionGroupID=" & PermissionGroupID
        Dim findRows As DataRow() = displayTable.Select(selectStr)

        Dim j As Integer
        For j = 0 To (findRows.Length) - 1
            row = dtItem.NewRow
            row(0) = findRows(j).Item("PermissionGroupID")
            row(1) = findRows(j).Item("PermissionGroupName")
            row(2) = findRows(j).Item("PermissionItemID")
            row(3) = findRows(j).Item("PermissionItemUrl")
            row(4) = findRows(j).Item("PermissionItemName")
            ' Rows with a null URL get no ExtraUrl, so that column stays DBNull for them.
            If Not IsDBNull(findRows(j).Item("PermissionItemUrl")) Then
                If (findRows(j).Item("PermissionItemUrl").IndexOf("?") <> -1) Then 'หา ? จาก String ที่ put มา ตรงนี้
                    row(5) = findRows(j).Item("PermissionItemUrl") + "&ID=" + findRows(j).Item("PermissionItemID").ToString() & "&Order=" + findRows(j).Item("PermissionItemOrder").ToString() & "&GroupID=" + findRows(j).Item("PermissionGroupID").ToString()
                Else
                    ' Example: URL "Inventory/A.aspx", item 12, order 3, group 4 gives
                    ' "Inventory/A.aspx?ID=12&Order=3&GroupID=4".
                    row(5) = findRows(j).Item("PermissionItemUrl") + "?ID=" + findRows(j).Item("PermissionItemID").ToString() & "&Order=" + findRows(j).Item("PermissionItemOrder").ToString() & "&GroupID=" + findRows(j).Item("PermissionGroupID").ToString()
                End If
            End If
            dtItem.Rows.Add(row)
        Next
        ' ============================= Prepare Data Item ============================ '
    End Sub
#End Region

    ''' <summary>
    ''' Returns the database name and address stored for product level 1 as a DataTable, leaving any
    ''' row checks to the caller.
    ''' </summary>
    Private Function GetIpAddressHQ(ByVal objDB As POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection) As DataTable
        Dim query As String = ""
        query = "SELECT databasename,ipaddress FROM  productlevel WHERE productlevelid=1"
        Return objDB.List(query, objCnn)
    End Function

    ''' <summary>
    ''' Works out the inventory ID for this site. A head office (headorbranch 0) gets 1. A branch
    ''' gets the productlevelid of the first row above level 1 that the query returns.
    ''' </summary>
    Public Function DefaultInventory(ByVal objDB As POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection) As Integer
        Dim query As String = ""
        Dim dtProperty As DataTable
        Dim dtProductLevel As DataTable
        Dim invID As Integer

        query = "SELECT headorbranch FROM property"
        ' Only the first property row is read. An empty table throws, which the caller's Try turns
        ' into returned error text.
        dtProperty = objDB.List(query, objCnn)

        query = "SELECT productlevelid,productlevelname,databasename,ipaddress,isinv FROM  productlevel WHERE productlevelid >1"
        dtProductLevel = objDB.List(query, objCnn)

        If (dtProperty.Rows(0).Item("headorbranch") = 0) Then
            invID = 1
        Else
            ' The query has no ORDER BY, so with several levels above 1 the chosen row depends on
            ' the order the server returns.
            invID = dtProductLevel.Rows(0).Item("productlevelid")
        End If

        Return invID
    End Function

    ''' <summary>
    ''' Returns the stored address of product level 1. A null column gives a fixed local fallback,
    ''' and an empty table throws.
    ''' </summary>
    Public Function DefaultIPAddressHQ(ByVal objDB As POSControl.CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection) As String
        Dim query As String = ""
        Dim _ipAddressHQ As String = ""
        Dim dt As DataTable
        query = "SELECT ipaddress FROM  productlevel WHERE productlevelid =1"
        dt = objDB.List(query, objCnn)
        If IsDBNull(dt.Rows(0).Item("ipaddress")) Then _ipAddressHQ = "127.0.0.1" Else _ipAddressHQ = dt.Rows(0).Item("ipaddress")
        Return _ipAddressHQ
    End Function

End Class
