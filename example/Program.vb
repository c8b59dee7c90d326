' Does the inventory web page's part: opens the connection, makes a CDBUtil and a FrameMenu, and prints the
' results of FrameMenu's five jobs. Optional arguments, in this order (defaults 1 1 1 0 3):
' staffId staffRoleId langId receiveSetting permissionItemAssignIDs. The database: the connection string in
' POS_DB, else the one that `bash db.sh pos example/sample.sql` starts.
Module Program
    Sub Main(ByVal args As String())
        Dim values() As String = {"1", "1", "1", "0", "3"}
        args.CopyTo(values, 0)
        Dim connectionString As String = Environment.GetEnvironmentVariable("POS_DB")
        If connectionString = "" Then connectionString = "Server=127.0.0.1;Port=3307;Database=pos;Uid=pos;Pwd=pos;CharSet=utf8mb4"
        Using cnn As New MySql.Data.MySqlClient.MySqlConnection(connectionString)
            cnn.Open()
            Dim db As New POSControl.CDBUtil
            Dim frame As New ClsMenupRoMiSe.FrameMenu
            Console.WriteLine("MenuInventory:")
            Console.WriteLine(frame.MenuInventory(db, cnn, -1, values(4), values(1), values(0), values(2), values(3), "inventoryMenu", "menu", "menuList", "menuItem"))
            Console.WriteLine("MainMenuInventory:")
            Console.WriteLine(frame.MainMenuInventory(db, cnn, -1, values(4), values(1), values(2), "mainMenu", "icon"))
            Console.WriteLine("AccordionMenu:")
            Console.WriteLine(frame.AccordionMenu(db, cnn, -1, values(4), values(1), values(2), "accordion", "accordionMenu", "", "accordionHeader", "ui-icon", "", "accordionItem", "", "accordionList"))
            Console.WriteLine("DefaultInventory:")
            Console.WriteLine(frame.DefaultInventory(db, cnn))
            Console.WriteLine("DefaultIPAddressHQ:")
            Console.WriteLine(frame.DefaultIPAddressHQ(db, cnn))
        End Using
    End Sub
End Module
