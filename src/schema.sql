-- The tables and columns that FrameMenu's queries read, in their plainest working form.
CREATE TABLE PermissionCategory (
    PermissionCategoryID INT PRIMARY KEY,
    PermissionCategoryOrder INT NOT NULL DEFAULT 0
);
CREATE TABLE PermissionCategoryName (
    PermissionCategoryNameID INT AUTO_INCREMENT PRIMARY KEY,
    PermissionCategoryID INT NOT NULL,
    LangID INT NOT NULL,
    PermissionCategoryName VARCHAR(100) NOT NULL
);
CREATE TABLE PermissionGroup (
    PermissionGroupID INT PRIMARY KEY,
    PermissionCategoryID INT NOT NULL,
    PermissionGroupOrder INT NOT NULL DEFAULT 0
);
CREATE TABLE PermissionGroupName (
    PermissionGroupNameID INT AUTO_INCREMENT PRIMARY KEY,
    PermissionGroupID INT NOT NULL,
    LangID INT NOT NULL,
    PermissionGroupName VARCHAR(100) NOT NULL
);
CREATE TABLE PermissionItem (
    PermissionItemID INT PRIMARY KEY,
    PermissionGroupID INT NOT NULL,
    PermissionItemParam VARCHAR(100),
    PermissionItemUrl VARCHAR(255),
    PermissionItemOrder INT NOT NULL DEFAULT 0,
    PermissionItemIDParent INT NOT NULL DEFAULT 0,
    PermissionItemAssign INT NOT NULL DEFAULT 0,
    Deleted INT NOT NULL DEFAULT 0
);
CREATE TABLE PermissionItemName (
    PermissionItemNameID INT AUTO_INCREMENT PRIMARY KEY,
    PermissionItemID INT NOT NULL,
    LangID INT NOT NULL,
    PermissionItemName VARCHAR(100) NOT NULL
);
CREATE TABLE StaffPermission (
    StaffRoleID INT NOT NULL,
    PermissionItemID INT NOT NULL,
    PRIMARY KEY (StaffRoleID, PermissionItemID)
);
CREATE TABLE property (
    headorbranch INT NOT NULL DEFAULT 0
);
CREATE TABLE productlevel (
    productlevelid INT PRIMARY KEY,
    productlevelname VARCHAR(100),
    databasename VARCHAR(100),
    ipaddress VARCHAR(100),
    isinv INT NOT NULL DEFAULT 0
);
