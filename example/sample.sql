-- Sample data for the example: two categories, three groups and their items in English (LangID 1) and
-- Thai (LangID 2), staff role 1, a head office database, and one document type of each transfer group.
INSERT INTO PermissionCategory VALUES (1, 1), (2, 2);
INSERT INTO PermissionCategoryName (PermissionCategoryID, LangID, PermissionCategoryName) VALUES
    (1, 1, 'Inventory'), (1, 2, 'คลังสินค้า'), (2, 1, 'Reports'), (2, 2, 'รายงาน');
INSERT INTO PermissionGroup VALUES (10, 1, 1), (11, 1, 2), (20, 2, 1);
INSERT INTO PermissionGroupName (PermissionGroupID, LangID, PermissionGroupName) VALUES
    (10, 1, 'Documents'), (10, 2, 'เอกสาร'), (11, 1, 'Stock'), (11, 2, 'สต็อก'), (20, 1, 'Reports'), (20, 2, 'รายงาน');
INSERT INTO PermissionItem (PermissionItemID, PermissionGroupID, PermissionItemUrl, PermissionItemOrder, PermissionItemIDParent, PermissionItemAssign) VALUES
    (15046, 10, 'Inventory/ReceiveDocument.aspx', 1, 0, 3), (15101, 10, 'Inventory/ReceiptFormPO.aspx', 1, 15046, 3),
    (15102, 10, 'Inventory/ReceiptFormTransfer.aspx?Mode=1', 2, 15046, 3), (15047, 10, 'Inventory/TransferDocument.aspx', 2, 0, 3),
    (15048, 10, 'Inventory/RequestDocument.aspx', 3, 0, 3), (15079, 10, 'Inventory/ReceiveFromTransfer.aspx', 4, 0, 3),
    (15068, 10, 'Inventory/PackingManagement.aspx', 5, 0, 3), (15097, 10, 'Inventory/PODocumentFromSelectBatch.aspx', 6, 0, 3),
    (15050, 11, 'Inventory/StockCount.aspx', 1, 0, 3), (15103, 11, 'Inventory/StockCountSheet.aspx', 1, 15050, 3),
    (15060, 11, 'Inventory/AdjustStock.aspx', 2, 0, 3), (15070, 20, 'Report/StockCard.aspx?Type=1', 1, 0, 3),
    (15098, 20, 'Logout.aspx', 9, 0, 3);
INSERT INTO PermissionItemName (PermissionItemID, LangID, PermissionItemName) VALUES
    (15046, 1, 'Receive'), (15046, 2, 'รับสินค้า'), (15101, 1, 'Receive From PO'), (15101, 2, 'รับจากใบสั่งซื้อ'),
    (15102, 1, 'Receive From Transfer'), (15102, 2, 'รับจากการโอน'), (15047, 1, 'Transfer'), (15047, 2, 'โอนสินค้า'),
    (15048, 1, 'Request'), (15048, 2, 'ขอเบิกสินค้า'), (15079, 1, 'Receive Transfer'), (15079, 2, 'รับโอนสินค้า'),
    (15068, 1, 'Packing'), (15068, 2, 'จัดเตรียมสินค้า'), (15097, 1, 'New Document'), (15097, 2, 'สร้างเอกสาร'),
    (15050, 1, 'Stock Count'), (15050, 2, 'ตรวจนับสต็อก'), (15103, 1, 'Count Sheet'), (15103, 2, 'ใบตรวจนับ'),
    (15060, 1, 'Adjust Stock'), (15060, 2, 'ปรับสต็อก'), (15070, 1, 'Stock Card'), (15070, 2, 'สต็อกการ์ด'),
    (15098, 1, 'Logout'), (15098, 2, 'ออกจากระบบ');
INSERT INTO StaffPermission VALUES (1, 15046), (1, 15101), (1, 15102), (1, 15047), (1, 15048), (1, 15079), (1, 15068),
    (1, 15097), (1, 15050), (1, 15103), (1, 15060), (1, 15070);
INSERT INTO property VALUES (0);
INSERT INTO productlevel VALUES (1, 'Head office', 'pos', '127.0.0.1', 1), (2, 'Branch 1', 'pos_branch1', NULL, 1);
INSERT INTO TransferGroupDocumentType VALUES
    (1, 11, 1, 'Request From Branch'), (1, 11, 2, 'ขอเบิกจากสาขา'), (2, 21, 1, 'Transfer To Branch'), (2, 21, 2, 'โอนไปสาขา'),
    (3, 31, 1, 'Receive From Head Office'), (3, 31, 2, 'รับจากสำนักงานใหญ่'), (4, 41, 1, 'Prepare For Branch'), (4, 41, 2, 'เตรียมสินค้าให้สาขา');
