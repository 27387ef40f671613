-- Database `dbo` of Sysazo Incentive in MariaDB's dialect (MariaDB stands in for SQL Server; the
-- program's T-SQL is rewritten by the Enterprise Library Data stand-in). scripts/db.sh loads it.
-- Integer types are chosen for the readers: INT -> GetInt32, TINYINT UNSIGNED -> GetByte,
-- SMALLINT -> GetInt16, BOOLEAN -> GetBoolean, DECIMAL -> GetDecimal, BINARY(8) -> byte[].

CREATE TABLE `Content` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `ParentID` INT NULL,
  `Type` TINYINT UNSIGNED NOT NULL,
  `Slug` VARCHAR(255) NOT NULL,
  `Title` VARCHAR(255) NOT NULL,
  `Summary` LONGTEXT NULL,
  `Body` LONGTEXT NULL,
  `Tags` TEXT NULL,
  `MimeType` VARCHAR(255) NULL,
  `Size` INT NULL,
  `Rating` DECIMAL(3,2) NOT NULL DEFAULT 0,
  `Views` INT NOT NULL DEFAULT 0,
  `SortIndex` SMALLINT NOT NULL DEFAULT 0,
  `AllowedChildren` TINYINT UNSIGNED NOT NULL DEFAULT 0,
  `Template` VARCHAR(255) NULL,
  `AllowedTemplates` TEXT NULL,
  `Created` DATETIME(3) NOT NULL,
  `CreatedBy` INT NOT NULL,
  `CreatedName` VARCHAR(255) NOT NULL,
  `Modified` DATETIME(3) NOT NULL,
  `ModifiedBy` INT NOT NULL,
  `ModifiedName` VARCHAR(255) NOT NULL,
  `ExternalName` VARCHAR(255) NULL,
  `ExternalEmail` VARCHAR(255) NULL,
  `ExternalUrl` VARCHAR(1024) NULL,
  `Visible` BOOLEAN NOT NULL DEFAULT 1,
  `VisibleFrom` DATETIME(3) NULL,
  `VisibleTo` DATETIME(3) NULL,
  `Deleted` BOOLEAN NOT NULL DEFAULT 0,
  `Version` BINARY(8) NOT NULL,
  `ChangeDescription` TEXT NULL,
  `Attributes` LONGTEXT NULL,
  `Shared` BOOLEAN NULL,
  `Likes` INT NOT NULL DEFAULT 0,
  `Space` TINYINT UNSIGNED NOT NULL DEFAULT 1,
  `SearchText` LONGTEXT NULL,
  KEY `IX_Content_Slug` (`Slug`),
  KEY `IX_Content_ParentID` (`ParentID`),
  FULLTEXT KEY `FT_Content` (`Title`, `SearchText`)
) DEFAULT CHARSET=utf8mb4;

-- Version stands for SQL Server's rowversion: a new value on every insert and update.
CREATE TRIGGER `Content_Version_Insert` BEFORE INSERT ON `Content` FOR EACH ROW
  SET NEW.`Version` = UNHEX(LPAD(HEX(UUID_SHORT()), 16, '0'));
CREATE TRIGGER `Content_Version_Update` BEFORE UPDATE ON `Content` FOR EACH ROW
  SET NEW.`Version` = UNHEX(LPAD(HEX(UUID_SHORT()), 16, '0'));

CREATE TABLE `User` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Name` VARCHAR(255) NOT NULL,
  `Email` VARCHAR(255) NULL,
  `DistinguishedName` VARCHAR(1024) NULL,
  `NetworkGUID` VARCHAR(64) NULL,
  `NetworkUsername` VARCHAR(255) NULL,
  `Username` VARCHAR(255) NOT NULL,
  `Password` VARCHAR(255) NULL,
  `Type` TINYINT UNSIGNED NOT NULL DEFAULT 0,
  `Created` DATETIME(3) NOT NULL,
  `Modified` DATETIME(3) NOT NULL,
  `IsAdmin` BOOLEAN NOT NULL DEFAULT 0,
  `Enabled` BOOLEAN NOT NULL DEFAULT 1,
  `LastLogin` DATETIME(3) NULL,
  `ContentID` INT NULL,
  `LastSync` DATETIME(3) NULL,
  `Status` VARCHAR(2000) NULL,
  `StatusModified` DATETIME(3) NOT NULL DEFAULT '1900-01-01'
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE `UserGroup` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Name` VARCHAR(255) NOT NULL,
  `Email` VARCHAR(255) NULL,
  `DistinguishedName` VARCHAR(1024) NULL,
  `NetworkGUID` VARCHAR(64) NULL,
  `Description` TEXT NULL,
  `Type` TINYINT UNSIGNED NOT NULL DEFAULT 0,
  `Created` DATETIME(3) NOT NULL,
  `Modified` DATETIME(3) NOT NULL
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE `UserGroupUser` (
  `UserID` INT NOT NULL,
  `UserGroupID` INT NOT NULL,
  PRIMARY KEY (`UserID`, `UserGroupID`)
);

CREATE TABLE `UserStatus` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `UserID` INT NOT NULL,
  `Status` VARCHAR(2000) NULL,
  `Created` DATETIME(3) NOT NULL,
  `Likes` INT NOT NULL DEFAULT 0,
  KEY `IX_UserStatus_UserID` (`UserID`)
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE `Like` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `UserID` INT NOT NULL,
  `ContentID` INT NULL,
  `FeedItemID` INT NULL,
  `UserStatusID` INT NULL,
  KEY `IX_Like_UserID` (`UserID`)
);

CREATE TABLE `Rating` (
  `ContentID` INT NOT NULL,
  `UserID` INT NOT NULL,
  `Value` SMALLINT NOT NULL,
  PRIMARY KEY (`ContentID`, `UserID`)
);

CREATE TABLE `Tag` (
  `ContentID` INT NOT NULL,
  `Name` VARCHAR(255) NOT NULL,
  PRIMARY KEY (`ContentID`, `Name`),
  KEY `IX_Tag_Name` (`Name`)
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE `Search` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Term` VARCHAR(255) NOT NULL,
  `Space` TINYINT UNSIGNED NOT NULL,
  `ContentID` INT NULL,
  `Created` DATETIME(3) NOT NULL DEFAULT (UTC_TIMESTAMP(3))
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE `Revision` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `ContentID` INT NOT NULL,
  `Title` VARCHAR(255) NOT NULL,
  `Summary` LONGTEXT NULL,
  `Body` LONGTEXT NULL,
  `MimeType` VARCHAR(255) NULL,
  `Size` INT NULL,
  `Created` DATETIME(3) NOT NULL,
  `CreatedBy` INT NOT NULL,
  `CreatedName` VARCHAR(255) NOT NULL,
  `Version` INT NOT NULL,
  `ChangeDescription` TEXT NULL,
  KEY `IX_Revision_ContentID` (`ContentID`)
) DEFAULT CHARSET=utf8mb4;

-- An entry grants a mask to a user or to a group (-1 is Everyone) on one content item.
CREATE TABLE `AccessControl` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `UserID` INT NULL,
  `UserGroupID` INT NULL,
  `ContentID` INT NOT NULL,
  `AccessMask` TINYINT UNSIGNED NOT NULL,
  KEY `IX_AccessControl_ContentID` (`ContentID`)
);

CREATE TABLE `Notification` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `UserID` INT NOT NULL,
  `ContentID` INT NOT NULL,
  `Recursive` BOOLEAN NOT NULL DEFAULT 0
);

CREATE TABLE `MailQueue` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `Sender` VARCHAR(255) NOT NULL,
  `Recipient` VARCHAR(1024) NOT NULL,
  `Subject` VARCHAR(1024) NOT NULL,
  `Body` LONGTEXT NOT NULL,
  `Html` BOOLEAN NOT NULL DEFAULT 0,
  `Created` DATETIME(3) NOT NULL,
  `StatusCode` TINYINT UNSIGNED NOT NULL DEFAULT 0,
  `StatusMessage` TEXT NULL
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE `LinkBack` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `ContentID` INT NOT NULL,
  `Type` INT NOT NULL,
  `Title` VARCHAR(1024) NULL,
  `Excerpt` TEXT NULL,
  `SourceUrl` VARCHAR(1024) NULL,
  `BlogName` VARCHAR(1024) NULL,
  `Created` DATETIME(3) NOT NULL
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE `LinkBackQueue` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `ContentID` INT NOT NULL,
  `TargetUrl` VARCHAR(1024) NULL,
  `Title` VARCHAR(1024) NULL,
  `AbsoluteUrl` VARCHAR(1024) NULL,
  `BlogName` VARCHAR(1024) NULL,
  `Excerpt` TEXT NULL
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE `Feed` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `RawXml` LONGTEXT NOT NULL,
  `FeedUrl` VARCHAR(1024) NOT NULL,
  `SiteUrl` VARCHAR(1024) NULL,
  `Title` VARCHAR(1024) NOT NULL,
  `Description` TEXT NULL,
  `Enabled` BOOLEAN NOT NULL DEFAULT 1,
  `Created` DATETIME(3) NOT NULL,
  `CreatedBy` INT NOT NULL,
  `CreatedName` VARCHAR(255) NOT NULL,
  `Modified` DATETIME(3) NOT NULL,
  `ModifiedBy` INT NOT NULL,
  `ModifiedName` VARCHAR(255) NOT NULL,
  FULLTEXT KEY `FT_Feed` (`Title`, `Description`)
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE `FeedItem` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `FeedID` INT NOT NULL,
  `RawXml` LONGTEXT NOT NULL,
  `ItemUrl` VARCHAR(1024) NOT NULL,
  `Title` VARCHAR(1024) NOT NULL,
  `Summary` LONGTEXT NULL,
  `Body` LONGTEXT NULL,
  `Published` DATETIME(3) NOT NULL,
  `Updated` DATETIME(3) NULL,
  `Likes` INT NOT NULL DEFAULT 0,
  KEY `IX_FeedItem_FeedID` (`FeedID`),
  FULLTEXT KEY `FT_FeedItem` (`Title`, `Summary`, `Body`)
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE `FeedStatus` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `FeedID` INT NOT NULL,
  `Updated` DATETIME(3) NOT NULL,
  `Message` TEXT NULL
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE `FeedPackageFeed` (
  `ContentID` INT NOT NULL,
  `FeedID` INT NOT NULL,
  `Filter` TEXT NOT NULL,
  PRIMARY KEY (`ContentID`, `FeedID`)
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE `Setting` (
  `Key` VARCHAR(255) NOT NULL PRIMARY KEY,
  `Value` LONGTEXT NULL
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE `WidgetTab` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `PageName` VARCHAR(255) NOT NULL,
  `ContentID` INT NULL,
  `UserID` INT NULL,
  `TabName` VARCHAR(255) NULL,
  `TabOrder` INT NOT NULL DEFAULT 0,
  `Columns` INT NOT NULL DEFAULT 1,
  `Shared` BOOLEAN NOT NULL DEFAULT 0,
  `Forced` BOOLEAN NOT NULL DEFAULT 0
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE `Widget` (
  `ID` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `WidgetTabID` INT NOT NULL,
  `WidgetID` VARCHAR(255) NOT NULL,
  `Configuration` LONGTEXT NULL,
  `State` TEXT NULL
) DEFAULT CHARSET=utf8mb4;

-- The effective mask of each user on each item: the entries of the user, of the user's groups
-- and of Everyone (-1, which holds every user) together.
CREATE VIEW `UserAccess` AS
SELECT u.`ID` AS `UserID`, ac.`ContentID`, BIT_OR(ac.`AccessMask`) AS `AccessMask`
FROM `AccessControl` ac
JOIN `User` u ON ac.`UserID` = u.`ID` OR ac.`UserGroupID` = -1
  OR ac.`UserGroupID` IN (SELECT ug.`UserGroupID` FROM `UserGroupUser` ug WHERE ug.`UserID` = u.`ID`)
GROUP BY u.`ID`, ac.`ContentID`;

-- The number of (not deleted) children of each type under each item.
CREATE VIEW `ChildCount` AS
SELECT `ParentID` AS `ContentID`, `Type` AS `ChildType`, COUNT(*) AS `Count`
FROM `Content`
WHERE `ParentID` IS NOT NULL AND `Deleted` = 0
GROUP BY `ParentID`, `Type`;

-- The version of this schema.
CREATE PROCEDURE `GetVersion`() SELECT '1.0.0' AS `Version`;

-- Built in: the anonymous user (-1) and the group Everyone (-1).
INSERT INTO `User` (`ID`, `Name`, `Username`, `Type`, `Created`, `Modified`, `IsAdmin`, `Enabled`)
VALUES (-1, 'Anonymous', 'anonymous', 0, UTC_TIMESTAMP(3), UTC_TIMESTAMP(3), 0, 1);
INSERT INTO `UserGroup` (`ID`, `Name`, `Type`, `Created`, `Modified`)
VALUES (-1, 'Everyone', 0, UTC_TIMESTAMP(3), UTC_TIMESTAMP(3));
