-- Schema of the back office database that the report page reads, with the program's own reference rows.
-- Shops, access rows, member groups, members and their history are the users' data.
CREATE DATABASE IF NOT EXISTS pos CHARACTER SET utf8mb4;
USE pos;

-- Languages of the back office, with the culture and the date format that the reports use
CREATE TABLE Language (
  LangID INT NOT NULL PRIMARY KEY,
  LangName VARCHAR(50) NOT NULL,
  CultureString VARCHAR(20) NOT NULL,
  FullDateTimeFormat VARCHAR(50) NOT NULL
);
INSERT INTO Language VALUES
  (1, 'English', 'en-US', 'dd MMMM yyyy HH:mm:ss'),
  (2, 'Thai', 'th-TH', 'dd MMMM yyyy HH:mm:ss');

-- Back office settings: DisplayShopByMasterShop 1 lists the shops by master shop
CREATE TABLE BackOfficeSetting (
  SettingName VARCHAR(50) NOT NULL PRIMARY KEY,
  SettingValue VARCHAR(255) NOT NULL
);
INSERT INTO BackOfficeSetting VALUES ('DisplayShopByMasterShop', '0');

-- Functions of the front (the POS); IsMemberCodeHistory 1: its use is kept in MemberCodeHistory
CREATE TABLE FrontFunction (
  FrontFunctionID INT NOT NULL PRIMARY KEY,
  Description VARCHAR(100) NOT NULL,
  Description_TH VARCHAR(100) NOT NULL,
  IsMemberCodeHistory TINYINT NOT NULL DEFAULT 0
);
INSERT INTO FrontFunction VALUES
  (1, 'Activate Member', 'เปิดใช้รหัสสมาชิก', 1),
  (2, 'Renew Member', 'ต่ออายุรหัสสมาชิก', 1);

-- Shops and master shops; a shop's MasterShopID is the master shop that it stands under
CREATE TABLE ProductLevel (
  ProductLevelID INT NOT NULL PRIMARY KEY,
  ProductLevelName VARCHAR(100) NOT NULL,
  IsMasterShop TINYINT NOT NULL DEFAULT 0,
  MasterShopID INT NOT NULL DEFAULT 0
);

-- The shops and master shops that each staff role may see
CREATE TABLE StaffRoleAccess (
  StaffRoleID INT NOT NULL,
  ProductLevelID INT NOT NULL,
  PRIMARY KEY (StaffRoleID, ProductLevelID)
);

CREATE TABLE MemberGroup (
  MemberGroupID INT NOT NULL PRIMARY KEY,
  MemberGroupName VARCHAR(100) NOT NULL
);

CREATE TABLE Members (
  MemberID INT NOT NULL PRIMARY KEY,
  MemberCode VARCHAR(50) NOT NULL,
  MemberName VARCHAR(200) NOT NULL,
  MemberGroupID INT NOT NULL DEFAULT 0
);

-- Each use of a member code history front function (activating, renewing) at a shop
CREATE TABLE MemberCodeHistory (
  HistoryID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  MemberID INT NOT NULL,
  ShopID INT NOT NULL,
  FrontFunctionID INT NOT NULL,
  HistoryDateTime DATETIME NOT NULL,
  KEY (HistoryDateTime)
);
