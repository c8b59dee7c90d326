DELETE FROM PermissionCategory; DELETE FROM PermissionCategoryName; DELETE FROM PermissionGroup; DELETE FROM PermissionGroupName;
DELETE FROM PermissionItem; DELETE FROM PermissionItemName; DELETE FROM StaffPermission; DELETE FROM property;
DELETE FROM productlevel; DELETE FROM TransferGroupDocumentType;
INSERT INTO PermissionCategory VALUES (1, 1);
INSERT INTO PermissionCategoryName (PermissionCategoryID, LangID, PermissionCategoryName) VALUES (1, 1, 'Inventory'), (1, 2, 'คลังสินค้า');
INSERT INTO PermissionGroup VALUES (10, 1, 1), (20, 1, 2);
INSERT INTO PermissionGroupName (PermissionGroupID, LangID, PermissionGroupName) VALUES (10, 1, 'Documents'), (20, 1, 'Stock'), (20, 2, 'สต็อก');
INSERT INTO PermissionItem (PermissionItemID, PermissionGroupID, PermissionItemUrl, PermissionItemOrder, PermissionItemIDParent, PermissionItemAssign, Deleted) VALUES
    (15046, 10, 'Inventory/Receive.aspx', 1, 0, 3, 0), (15047, 10, 'Inventory/Transfer.aspx', 2, 0, 3, 0),
    (15079, 10, 'Inventory/ReceiveTransfer.aspx', 3, 0, 3, 0), (15068, 10, 'Inventory/Packing.aspx', 4, 0, 3, 0),
    (15069, 10, 'Inventory/Hidden.aspx', 5, 0, 3, 0), (15097, 10, 'Inventory/NewDocument.aspx', 6, 0, 3, 0),
    (15050, 20, 'Inventory/Stock.aspx', 1, 0, 3, 0), (15051, 20, 'Inventory/StockCount.aspx?Mode=1', 1, 15050, 3, 0),
    (15052, 20, 'Inventory/Report.aspx?Type=2', 2, 0, 3, 0), (15053, 20, 'Inventory/Deleted.aspx', 3, 0, 3, 1),
    (15054, 20, 'Inventory/Other.aspx', 4, 0, 4, 0), (15098, 20, 'Logout.aspx', 9, 0, 3, 0);
INSERT INTO PermissionItemName (PermissionItemID, LangID, PermissionItemName) VALUES
    (15046, 1, 'Receive'), (15047, 1, 'Transfer'), (15079, 1, 'Receive Transfer'), (15068, 1, 'Packing'), (15069, 1, 'Hidden'),
    (15097, 1, 'New Document'), (15050, 1, 'Stock'), (15051, 1, 'Stock Count'), (15052, 1, 'Report'), (15053, 1, 'Deleted'),
    (15054, 1, 'Other'), (15098, 1, 'Logout'), (15052, 2, 'รายงาน'), (15098, 2, 'ออกจากระบบ');
INSERT INTO StaffPermission VALUES (1, 15046), (1, 15047), (1, 15079), (1, 15068), (1, 15069), (1, 15097), (1, 15050),
    (1, 15051), (1, 15052), (1, 15053), (1, 15054), (2, 15052);
INSERT INTO property VALUES (0);
INSERT INTO productlevel VALUES (1, 'Head office', 'pos_hq', '127.0.0.2', 1), (2, 'Branch', 'pos_branch', NULL, 1);
INSERT INTO TransferGroupDocumentType VALUES (1, 101, 1, 'Request A'), (2, 201, 1, 'Transfer B'), (3, 301, 1, 'Receive C'), (4, 401, 1, 'Prepare D');
