-- The tables and columns that the frame menu reads, for MariaDB.
SET NAMES utf8mb4;

CREATE TABLE TextParam (
    TextParamID INT NOT NULL PRIMARY KEY,
    ParamID INT NOT NULL,
    LangID INT NOT NULL,
    TextParamValue VARCHAR(255) NOT NULL
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE PermissionGroup (
    PermissionGroupID INT NOT NULL PRIMARY KEY,
    PermissionCategoryID INT NOT NULL DEFAULT 0,
    PermissionGroupOrder INT NOT NULL DEFAULT 0
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE PermissionGroupName (
    PermissionGroupID INT NOT NULL,
    LangID INT NOT NULL,
    PermissionGroupName VARCHAR(255) NOT NULL,
    PRIMARY KEY (PermissionGroupID, LangID)
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE PermissionItem (
    PermissionItemID INT NOT NULL PRIMARY KEY,
    PermissionGroupID INT NOT NULL,
    PermissionItemParam VARCHAR(255) NULL,
    PermissionItemUrl VARCHAR(255) NULL,
    PermissionItemOrder INT NOT NULL DEFAULT 0,
    PermissionItemIDParent INT NOT NULL DEFAULT 0,
    PermissionItemAssign INT NOT NULL DEFAULT 0,
    Deleted INT NOT NULL DEFAULT 0
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE PermissionItemName (
    PermissionItemID INT NOT NULL,
    LangID INT NOT NULL,
    PermissionItemName VARCHAR(255) NOT NULL
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE StaffPermission (
    StaffRoleID INT NOT NULL,
    PermissionItemID INT NOT NULL,
    PRIMARY KEY (StaffRoleID, PermissionItemID)
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE ProgramProperty (
    ProgramTypeID INT NOT NULL,
    PropertyID INT NOT NULL,
    Deleted INT NOT NULL DEFAULT 0,
    PRIMARY KEY (ProgramTypeID, PropertyID)
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE ProgramPropertyValue (
    ProgramTypeID INT NOT NULL,
    PropertyID INT NOT NULL,
    PropertyValue INT NOT NULL DEFAULT 0,
    PRIMARY KEY (ProgramTypeID, PropertyID)
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE ProductLevel (
    HasRedeemFeature INT NOT NULL DEFAULT 0,
    HasBankAccountFeature INT NOT NULL DEFAULT 0,
    HasCheckerSystem INT NOT NULL DEFAULT 0
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE Property (
    MultiBranch INT NOT NULL DEFAULT 0
) DEFAULT CHARSET = utf8mb4;

CREATE TABLE LinkOtherSystemFeature (
    SystemTypeID INT NOT NULL PRIMARY KEY,
    IsAvailable INT NOT NULL DEFAULT 0
) DEFAULT CHARSET = utf8mb4;
