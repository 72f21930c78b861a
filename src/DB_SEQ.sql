-- DB_SEQ: the tables the program reads and writes. Plain T-SQL that SQL Server and the stand-in
-- (stubs/) both run. Users, materials and orders are a site's data and are not put in here.
CREATE TABLE TB_SCP_ORDER (
    [pds-number] NVARCHAR(50) NOT NULL,
    [line-no] INT NOT NULL,
    [part-no] NVARCHAR(50) NOT NULL,
    [kanban-no] NVARCHAR(50) NULL,
    sequence NVARCHAR(50) NULL
);
CREATE TABLE TB_MASTER_MATERIAL (
    customer_material NVARCHAR(50) NOT NULL PRIMARY KEY,
    material NVARCHAR(50) NOT NULL
);
CREATE TABLE TB_CHECK_SEQ (
    [pds-number] NVARCHAR(50) NOT NULL,
    [line-no] INT NOT NULL,
    [ekb-number] NVARCHAR(50) NULL,
    [part-code] NVARCHAR(50) NULL,
    [tag007-number] NVARCHAR(100) NULL,
    [skid-barcode] NVARCHAR(100) NULL,
    sequence NVARCHAR(50) NULL,
    fgcheck BIT NOT NULL DEFAULT 0,
    [fgcheck-date] DATETIME NULL,
    dvcheck BIT NOT NULL DEFAULT 0,
    [dvcheck-date] DATETIME NULL
);
CREATE TABLE TB_CHECK_ACTIVITY_LOG (
    [pds-number] NVARCHAR(50) NULL,
    [line-no] NVARCHAR(10) NULL,
    [sequence] NVARCHAR(50) NULL,
    barcode_type NVARCHAR(20) NULL,
    barcode NVARCHAR(100) NULL,
    message_type NVARCHAR(10) NULL,
    message NVARCHAR(500) NULL,
    department NVARCHAR(10) NULL,
    datesys DATETIME NOT NULL
);
CREATE TABLE TB_MENU_LOCK (
    MenuName NVARCHAR(50) NOT NULL PRIMARY KEY,
    IsLocked BIT NOT NULL DEFAULT 0,
    UserBy NVARCHAR(50) NULL,
    HostBy NVARCHAR(100) NULL,
    IPAddress NVARCHAR(50) NULL,
    LockedTime DATETIME NULL
);
CREATE TABLE TB_MASTER_USER (
    id INT NOT NULL PRIMARY KEY,
    username NVARCHAR(50) NOT NULL,
    password NVARCHAR(50) NOT NULL,
    userlevel NVARCHAR(10) NOT NULL
);
INSERT INTO TB_MENU_LOCK (MenuName, IsLocked) VALUES ('FG Scan', 0);
INSERT INTO TB_MENU_LOCK (MenuName, IsLocked) VALUES ('DV Scan', 0);
