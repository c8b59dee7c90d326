' FrameMenu's jobs, called as the inventory page calls them, against the MariaDB that db.sh starts
' (bash db.sh pos_test), with the data of data.sql loaded anew before each test.
Public Class FrameMenuTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so this connection is opened in New and closed in
    ''' Dispose once per test, against the pos_test database on port 3307.
    ''' </summary>
    Private ReadOnly cnn As New MySqlConnection("Server=127.0.0.1;Port=3307;Database=pos_test;Uid=pos;Pwd=pos;CharSet=utf8mb4")
    Private ReadOnly db As New POSControl.CDBUtil
    Private ReadOnly frame As New ClsMenupRoMiSe.FrameMenu

    Public Sub New()
        cnn.Open()
        ' The data is reloaded on every construction, so an UPDATE made by one test (headorbranch,
        ' ipaddress) never carries into the next. The whole file goes through a single
        ' ExecuteNonQuery call.
        Run(IO.File.ReadAllText(IO.Path.Combine(AppContext.BaseDirectory, "data.sql")))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        cnn.Close()
    End Sub

    ''' <summary>
    ''' Runs SQL without reading any result. Tests use it to change property or productlevel rows
    ''' between two calls of the same job.
    ''' </summary>
    Private Sub Run(ByVal sql As String)
        Dim cmd As New MySqlCommand(sql, cnn)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Fixes the arguments the tests do not vary: objects -1, staffId 7, langId 1, and "inv" as the
    ''' outer div id. The defaults, receiveSetting 0 and assign IDs "3", match the example
    ''' program's.
    ''' </summary>
    Private Function Menu(ByVal staffRoleID As Integer, Optional ByVal receiveSetting As Integer = 0, Optional ByVal assignIDs As String = "3") As String
        Return frame.MenuInventory(db, cnn, -1, assignIDs, staffRoleID, 7, 1, receiveSetting, "inv", "", "", "")
    End Function

    ' One item's popup dialog, which MenuInventory appends after its div.
    Private Shared Function Dialog(ByVal html As String, ByVal itemID As Integer) As String
        ' If the item has no dialog, start is -1 and the IndexOf call below throws, which fails
        ' the test instead of hiding the gap.
        Dim start As Integer = html.IndexOf("<div id=""dialog_" & itemID & """")
        ' The length is the distance from the dialog's opening tag to the next clear-both div
        ' after it. For example, start 500 and that div at 800 give the 300 characters of that one
        ' dialog.
        Return html.Substring(start, html.IndexOf("<div style=""clear: both; width:100%;"">", start) - start)
    End Function

    <Fact>
    Public Sub MenuInventory_ShowsEachGroupWithItsButtonsAndDialogs()
        ' Role 1 with langId 1 gives English labels and LangID=en links. InvId=1 is the
        ' head-office inventory that DefaultInventory returns for the unchanged data.
        Dim html As String = Menu(1)
        Assert.StartsWith("<div id=""inv""><div style=""font-weight:bold; font-size:12px;"">Documents</div>", html)
        Assert.Contains("onclick=""popupdialog('dialog_15047');""><img src=""images/icon/15047.png""", html)
        Assert.Contains("<div id=""dialog_15047"" title=""Transfer"" style=""display:none;"">", html)
        Assert.Contains("addTab('#t15052','Report','Inventory/Report.aspx?Type=2&ID=15052&Order=2&GroupID=20&LangID=en&InvId=1');", html)
    End Sub

    <Fact>
    Public Sub MenuInventory_DialogsListTheirOwnDocumentTypesAndChildItems()
        Dim html As String = Menu(1)
        ' Each dialog lists only its own transfer group's document types: 15047 has Transfer B,
        ' whose URL parameter is spelled DocTrnasferTypeID, and not Receive C.
        Assert.Contains("'Transfer B','Inventory/TransferDocument.aspx?LangID=en&DocTrnasferTypeID=201&InvId=1'", Dialog(html, 15047))
        Assert.DoesNotContain("Receive C", Dialog(html, 15047))
        Assert.Contains("'Receive C','Inventory/ReceiveFromTransfer.aspx?LangID=en&DocReceiveTypeId=301&InvId=1'", Dialog(html, 15079))
        Assert.DoesNotContain("Prepare D", Dialog(html, 15079))
        ' The prepare dialog puts a fixed Thai prefix before the request type's name.
        Assert.Contains("'รอบเตรียมRequest A','Inventory/PackingManagement.aspx?LangID=en&DocPackingTypeId=101&InvId=1'", Dialog(html, 15068))
        Assert.Contains("addTab('#t15051','Stock Count','Inventory/StockCount.aspx?Mode=1&LangID=en&InvId=1');", Dialog(html, 15050))
        ' receiveSetting 1 switches the receive page from ReceiveFromTransfer to
        ' ReceiveCompareFromTransfer.
        Assert.Contains("'Receive C','Inventory/ReceiveCompareFromTransfer.aspx?LangID=en&DocReceiveTypeId=301&InvId=1'", Dialog(Menu(1, receiveSetting:=1), 15079))
    End Sub

    <Fact>
    Public Sub MenuInventory_HeadOfficeAndBranchDifferIn15068And15097()
        Dim html As String = Menu(1)
        ' With data.sql's headorbranch value, dialog 15068 is present and 15069 never appears.
        Assert.Contains("dialog_15068", html)
        Assert.DoesNotContain("15069", html)
        Assert.Contains("'New Document','Inventory/PODocumentFromSelectBatch.aspx?LangID=en&staffId=7&staffRoleId=1&InvId=1'", html)
        Run("UPDATE property SET headorbranch = 1")
        html = Menu(1)
        Assert.DoesNotContain("15068", html)
        Assert.DoesNotContain("15069", html)
        Assert.Contains("'New Document','http://127.0.0.2/promiseinventory/Inventory/PODocumentFromSelectBatch.aspx?LangID=en&LinkAction=1&staffId=7&staffRoleId=1&InvId=2'", html)
    End Sub

    <Fact>
    Public Sub MenuInventory_ShowsTheRolesItemsAndLogoutForEveryRole()
        ' Role 2 sees the Report item but not the Transfer dialog 15047, and both roles get the
        ' Logout link.
        Dim html As String = Menu(2)
        Assert.Contains("addTab('#t15052'", html)
        Assert.DoesNotContain("15047", html)
        Assert.Contains("onclick=""Logout();""", html)
        Assert.Contains("onclick=""Logout();""", Menu(1))
    End Sub

    <Fact>
    Public Sub MainMenuInventory_NestsGroupsAndItemsWithReceiveSubLinks()
        ' The last two strings become the class of the outer ul and of every icon span.
        Dim html As String = frame.MainMenuInventory(db, cnn, -1, "3", 1, 1, "menu", "icon")
        ' Receive (15046) carries a nested ul of receive sub-links, starting with Receive From
        ' Order and closed after Receive From Transfer.
        Assert.StartsWith("<ul class=""menu""><li><a href=""#""><span class=""icon""></span>Documents</a><ul>" &
                          "<li><a href=""Inventory/Receive.aspx?ID=15046&Order=1&GroupID=10&LangID=en""><span class=""icon""></span>Receive</a><ul>" &
                          "<li><span class=""icon""></span><a href=""Inventory/ReceiptFormPO.aspx?LangID=en"">Receive From Order</a></li>", html)
        Assert.Contains("<a href=""Inventory/ReceiptFormTransfer.aspx?LangID=en"">Receive From Transfer</a></li></ul></li>", html)
        Assert.Contains("<li><a href=""Inventory/Report.aspx?Type=2&ID=15052&Order=2&GroupID=20&LangID=en""><span class=""icon""></span>Report</a></li>", html)
        Assert.EndsWith("</ul></li></ul>", html)
    End Sub

    <Fact>
    Public Sub Menus_ListTopLevelLiveItemsOfTheAssignIDsCategoryAndLanguage()
        ' A non-numeric entry after a valid ID still yields the ID-3 menu, whereas "x" alone gives
        ' exception text in the failure test.
        Dim html As String = frame.MainMenuInventory(db, cnn, -1, "3, x", 1, 1, "", "")
        Assert.Contains("ID=15050&", html)
        Assert.DoesNotContain("15051", html)
        Assert.DoesNotContain("15053", html)
        Assert.DoesNotContain("15054", html)
        ' Item 15054 shows up only once 4 is in the assign-ID list.
        Assert.Contains("ID=15054&", frame.MainMenuInventory(db, cnn, -1, "3,4", 1, 1, "", ""))
        ' An objects value of 2 instead of -1 leaves the list empty.
        Assert.Equal("<ul class=""""></ul>", frame.MainMenuInventory(db, cnn, 2, "3", 1, 1, "", ""))
        ' langId 2 gives Thai labels, LangID=th links, and only the Report item under its group.
        Assert.Equal("<ul class=""""><li><a href=""#""><span class=""""></span>สต็อก</a><ul>" &
                     "<li><a href=""Inventory/Report.aspx?Type=2&ID=15052&Order=2&GroupID=20&LangID=th""><span class=""""></span>รายงาน</a></li></ul></li></ul>",
                     frame.MainMenuInventory(db, cnn, -1, "3", 1, 2, "", ""))
    End Sub

    <Fact>
    Public Sub AccordionMenu_NumbersItemsOnAcrossGroupsAndLeavesOutEmptyAttributes()
        ' Only the div id and the header class are set, and the attributes with empty values are
        ' expected to be left out.
        Dim html As String = frame.AccordionMenu(db, cnn, -1, "3", 1, 1, "acc", "", "", "head", "", "", "", "", "")
        Assert.StartsWith("<div id=""acc""><h3 class=""head""><a href=""#"">Documents</a></h3><div><ul>" &
                          "<li><a href=""#"" onclick=""addTab(1, 'Inventory/Receive.aspx?ID=15046&Order=1&GroupID=10', 'Receive');"" > Receive</a></li>", html)
        Assert.Contains("<h3 class=""head""><a href=""#"">Stock</a></h3><div><ul>" &
                        "<li><a href=""#"" onclick=""addTab(7, 'Inventory/Stock.aspx?ID=15050&Order=1&GroupID=20', 'Stock');"" > Stock</a></li>", html)
        ' addTab's first argument counts items on across groups: Receive is 1, Stock 7, and Report
        ' 8 closes the last list.
        Assert.EndsWith("addTab(8, 'Inventory/Report.aspx?Type=2&ID=15052&Order=2&GroupID=20', 'Report');"" > Report</a></li></ul></div></div>", html)
    End Sub

    <Fact>
    Public Sub MenuCalls_ReturnTheExceptionTextWhenAQueryFails()
        ' On a failed query the three menu jobs return the exception's text instead of throwing,
        ' so these tests match its type-name prefix.
        Assert.StartsWith("MySql.Data.MySqlClient.MySqlException", Menu(1, assignIDs:="x"))
        Assert.StartsWith("MySql.Data.MySqlClient.MySqlException", frame.MainMenuInventory(db, cnn, -1, "x", 1, 1, "", ""))
        Assert.StartsWith("MySql.Data.MySqlClient.MySqlException", frame.AccordionMenu(db, cnn, -1, "x", 1, 1, "", "", "", "", "", "", "", "", ""))
    End Sub

    <Fact>
    Public Sub DefaultInventory_IsOneAtHeadOfficeElseTheBranchLevel()
        ' data.sql starts as head office, giving 1. Setting headorbranch to 1 gives 2.
        Assert.Equal(1, frame.DefaultInventory(db, cnn))
        Run("UPDATE property SET headorbranch = 1")
        Assert.Equal(2, frame.DefaultInventory(db, cnn))
    End Sub

    <Fact>
    Public Sub DefaultIPAddressHQ_IsTheHeadOfficeAddressOrLoopbackWhereNull()
        Assert.Equal("127.0.0.2", frame.DefaultIPAddressHQ(db, cnn))
        ' With productlevel 1's address set to NULL, the job falls back to 127.0.0.1.
        Run("UPDATE productlevel SET ipaddress = NULL WHERE productlevelid = 1")
        Assert.Equal("127.0.0.1", frame.DefaultIPAddressHQ(db, cnn))
    End Sub
End Class
