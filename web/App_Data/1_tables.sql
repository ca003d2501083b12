-- The site's tables, in MariaDB's dialect (loaded in name order into database `wan`, utf8mb4).
-- Flags and counters are INT NOT NULL DEFAULT 0 (the pages int.Parse them), dates are DATETIME,
-- money is DECIMAL(19,4), and every NOT NULL column has a default so that the inline INSERTs,
-- which name only some columns, work in strict mode.
-- Some column names are left out of some tables on purpose: the inline SQL joins tables and names
-- columns such as UserName, PracticeID, State, CreateTime or PayTime without a table prefix, so a
-- second table carrying the same name would make those queries ambiguous.
-- Reloading this file drops and recreates every table (and so empties it).

SET NAMES utf8mb4;

-- Admins of the back office. LoginTimes is read by the login page and raised by Pr_AddAdminInfo.
-- (No CreateTime, GameName, QQ, PracticeName, BusinessID, ... here: they are joined unqualified.)
DROP TABLE IF EXISTS wan_Admin;
CREATE TABLE wan_Admin (
  UserID         INT AUTO_INCREMENT PRIMARY KEY,
  UserName       VARCHAR(50)  NOT NULL DEFAULT '',
  Password       VARCHAR(255) NOT NULL DEFAULT '',
  RoleID         INT NOT NULL DEFAULT 0,
  LoginTimes     INT NOT NULL DEFAULT 0,
  LastLoginIP    VARCHAR(200) NOT NULL DEFAULT '',
  LastLoginTime  DATETIME NULL,
  LastLogoutTime DATETIME NULL,
  KEY IX_wan_Admin_UserName (UserName)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Admin groups. RoleNo is a comma-wrapped list of page numbers (",1000,1001,...,").
-- (No UserID here.)
DROP TABLE IF EXISTS wan_Role;
CREATE TABLE wan_Role (
  RoleID   INT AUTO_INCREMENT PRIMARY KEY,
  RoleName VARCHAR(50)  NOT NULL DEFAULT '',
  RoleNo   VARCHAR(1000) NOT NULL DEFAULT ''
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Site styles (the prefix really is wang_). StylePath is a folder under App_Themes.
DROP TABLE IF EXISTS wang_Style;
CREATE TABLE wang_Style (
  StyleID    INT AUTO_INCREMENT PRIMARY KEY,
  StylePic   VARCHAR(255) NOT NULL DEFAULT '',
  StyleTitle VARCHAR(100) NOT NULL DEFAULT '',
  StylePath  VARCHAR(100) NOT NULL DEFAULT '',
  IsDefault  INT NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- The company (one row; the first row is the one read). Url is the logo, e.g. /Picture/logo.gif.
DROP TABLE IF EXISTS wan_Company;
CREATE TABLE wan_Company (
  CompanyID      INT AUTO_INCREMENT PRIMARY KEY,
  CompanyName    VARCHAR(200)  NOT NULL DEFAULT '',
  CompanyInfo    MEDIUMTEXT    NOT NULL DEFAULT '',
  CompanyPhone   VARCHAR(255)  NOT NULL DEFAULT '',
  CompanyQQ      VARCHAR(50)   NOT NULL DEFAULT '',
  CompanyEmail   VARCHAR(255)  NOT NULL DEFAULT '',
  CompanyFax     VARCHAR(50)   NOT NULL DEFAULT '',
  CompanyAddress VARCHAR(255)  NOT NULL DEFAULT '',
  CompanyPost    VARCHAR(50)   NOT NULL DEFAULT '',
  CompanyPolice  VARCHAR(200)  NOT NULL DEFAULT '',
  CompanyTitle   VARCHAR(1000) NOT NULL DEFAULT '',
  Url            VARCHAR(255)  NOT NULL DEFAULT ''
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Studio logins. State: 0 pending review, 1 approved, 2 locked.
-- (No PracticeID/PracticeName/..., AddressID, AddressName, BankID, BankName, ToWho, Notice*.)
DROP TABLE IF EXISTS wan_Users;
CREATE TABLE wan_Users (
  UserID        INT AUTO_INCREMENT PRIMARY KEY,
  UserName      VARCHAR(50)  NOT NULL DEFAULT '',
  Password      VARCHAR(255) NOT NULL DEFAULT '',
  State         INT NOT NULL DEFAULT 0,
  LoginTimes    INT NOT NULL DEFAULT 0,
  LastLoginIP   VARCHAR(200) NOT NULL DEFAULT '',
  LastLoginTime DATETIME NULL,
  LastLeaveTime DATETIME NULL,
  CreateTime    DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY UX_wan_Users_UserName (UserName)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Studio profile, one per wan_Users row.
-- (No UserName, State, BusinessID, GameTask, DelayTime, JieSuan, GameStart, ShengHe.)
DROP TABLE IF EXISTS wan_Practice;
CREATE TABLE wan_Practice (
  PracticeID       INT AUTO_INCREMENT PRIMARY KEY,
  UserID           INT NOT NULL DEFAULT 0,
  PracticeName     VARCHAR(200) NOT NULL DEFAULT '',
  AddressID        INT NOT NULL DEFAULT 0,
  PracticeSimple   VARCHAR(255) NOT NULL DEFAULT '',
  PracticeIntro    MEDIUMTEXT   NOT NULL DEFAULT '',
  PracticeRealName VARCHAR(50)  NOT NULL DEFAULT '',
  PracticeCardID   VARCHAR(100) NOT NULL DEFAULT '',
  PracticeQQ       VARCHAR(50)  NOT NULL DEFAULT '',
  PracticePhone    VARCHAR(50)  NOT NULL DEFAULT '',
  PracticeMobile   VARCHAR(50)  NOT NULL DEFAULT '',
  PracticeEmail    VARCHAR(255) NOT NULL DEFAULT '',
  BankID           INT NOT NULL DEFAULT 0,
  PracticeBCardID  VARCHAR(50)  NOT NULL DEFAULT '',
  PracticeUrl      VARCHAR(255) NOT NULL DEFAULT '',
  CreateTime       DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  KEY IX_wan_Practice_UserID (UserID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Which games a studio levels. AddressID is copied from the studio (the region filter reads it).
DROP TABLE IF EXISTS wan_PGame;
CREATE TABLE wan_PGame (
  PGameID    INT AUTO_INCREMENT PRIMARY KEY,
  PracticeID INT NOT NULL DEFAULT 0,
  GameID     INT NOT NULL DEFAULT 0,
  GameName   VARCHAR(100) NOT NULL DEFAULT '',
  AddressID  INT NOT NULL DEFAULT 0,
  KEY IX_wan_PGame_PracticeID (PracticeID),
  KEY IX_wan_PGame_GameID (GameID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Games. GameNum is a view counter.
-- (No State, CreateTime, MessageID, MessageTime, BusinessID, QQ, PracticeName, ... here.)
DROP TABLE IF EXISTS wan_Game;
CREATE TABLE wan_Game (
  GameID   INT AUTO_INCREMENT PRIMARY KEY,
  GameName VARCHAR(100) NOT NULL DEFAULT '',
  GameRank INT NOT NULL DEFAULT 0,
  GameNum  INT NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Levelling orders. GameTask starts with "<days>天等级"; DelayTime is a number of days.
-- ShengHe: 0 not reviewed, 1 approved. State: 0 in progress, 1 finished. JieSuan: 0/1 settled.
-- UserID: the admin who reviewed the order (set by Pr_UpDateShengHe).
-- (No UserName, GameName, AddressName, PracticePhone here.)
DROP TABLE IF EXISTS wan_Business;
CREATE TABLE wan_Business (
  BusinessID   INT AUTO_INCREMENT PRIMARY KEY,
  GameID       INT NOT NULL DEFAULT 0,
  GameMessage  VARCHAR(500) NOT NULL DEFAULT '',
  BGameID      VARCHAR(50)  NOT NULL DEFAULT '',
  GameTask     VARCHAR(200) NOT NULL DEFAULT '',
  DelayTime    INT NOT NULL DEFAULT 0,
  GameStart    DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  ModeTime     VARCHAR(50)  NOT NULL DEFAULT '',
  QQ           VARCHAR(50)  NOT NULL DEFAULT '',
  Mobile       VARCHAR(50)  NOT NULL DEFAULT '',
  Phone        VARCHAR(50)  NOT NULL DEFAULT '',
  PracticeName VARCHAR(200) NOT NULL DEFAULT '',
  PracticeID   INT NOT NULL DEFAULT 0,
  Pay          DECIMAL(19,4) NOT NULL DEFAULT 0,
  Card         VARCHAR(50)  NOT NULL DEFAULT '',
  Agreemet     MEDIUMTEXT   NOT NULL DEFAULT '',
  CreateTime   DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  ShengHe      INT NOT NULL DEFAULT 0,
  State        INT NOT NULL DEFAULT 0,
  JieSuan      INT NOT NULL DEFAULT 0,
  UserID       INT NOT NULL DEFAULT 0,
  KEY IX_wan_Business_GameID (GameID),
  KEY IX_wan_Business_PracticeID (PracticeID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Payout / settlement records. PayToName: the studio paid (empty when not given).
-- (No BankName here.)
DROP TABLE IF EXISTS wan_Pay;
CREATE TABLE wan_Pay (
  PayID      INT AUTO_INCREMENT PRIMARY KEY,
  BusinessID INT NOT NULL DEFAULT 0,
  BankID     INT NOT NULL DEFAULT 0,
  PayName    VARCHAR(100) NOT NULL DEFAULT '',
  Money      DECIMAL(19,4) NOT NULL DEFAULT 0,
  PayToName  VARCHAR(200) NOT NULL DEFAULT '',
  PayTime    DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  State      INT NOT NULL DEFAULT 0,
  Online     INT NOT NULL DEFAULT 0,
  KEY IX_wan_Pay_BusinessID (BusinessID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Banks (IDs contiguous from 1: the pages take list position + 1 as the BankID).
-- (No PayID, PayTime, BusinessID, PayName, Money here.)
DROP TABLE IF EXISTS wan_Bank;
CREATE TABLE wan_Bank (
  BankID   INT AUTO_INCREMENT PRIMARY KEY,
  BankName VARCHAR(50) NOT NULL DEFAULT ''
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Regions (column order matters: `select *` is read by ordinal 0 = AddressID, 1 = AddressName;
-- IDs contiguous from 1). (No PracticeID, PracticeName, UserName here.)
DROP TABLE IF EXISTS wan_Address;
CREATE TABLE wan_Address (
  AddressID   INT AUTO_INCREMENT PRIMARY KEY,
  AddressName VARCHAR(50) NOT NULL DEFAULT ''
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Quick order requests ("拍单") from the home page.
DROP TABLE IF EXISTS wan_Message;
CREATE TABLE wan_Message (
  MessageID    INT AUTO_INCREMENT PRIMARY KEY,
  MessageLine  VARCHAR(100) NOT NULL DEFAULT '',
  GameID       INT NOT NULL DEFAULT 0,
  MessageQQ    VARCHAR(100) NOT NULL DEFAULT '',
  MessagePhone VARCHAR(50)  NOT NULL DEFAULT '',
  MessageOrder MEDIUMTEXT   NOT NULL DEFAULT '',
  MessageTime  DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Site notices. UserID: the admin who wrote it.
DROP TABLE IF EXISTS wan_Notice;
CREATE TABLE wan_Notice (
  NoticeID    INT AUTO_INCREMENT PRIMARY KEY,
  NoticeTitle VARCHAR(255) NOT NULL DEFAULT '',
  NoticeBody  MEDIUMTEXT   NOT NULL DEFAULT '',
  NoticeTime  DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UserID      INT NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- A studio's own notices, keyed by the studio's wan_Users.UserID.
DROP TABLE IF EXISTS wan_PrNotice;
CREATE TABLE wan_PrNotice (
  NoticeID    INT AUTO_INCREMENT PRIMARY KEY,
  UserID      INT NOT NULL DEFAULT 0,
  NoticeTitle VARCHAR(255) NOT NULL DEFAULT '',
  NoticeBody  MEDIUMTEXT   NOT NULL DEFAULT '',
  NoticeTime  DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  KEY IX_wan_PrNotice_UserID (UserID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Help / FAQ. ToWho: 0 the public site, 1 studios (the user centre lists ToWho=1).
DROP TABLE IF EXISTS wan_Help;
CREATE TABLE wan_Help (
  HelpID     INT AUTO_INCREMENT PRIMARY KEY,
  HelpTitle  VARCHAR(255) NOT NULL DEFAULT '',
  HelpBody   MEDIUMTEXT   NOT NULL DEFAULT '',
  ToWho      INT NOT NULL DEFAULT 0,
  UserID     INT NOT NULL DEFAULT 0,
  CreateTime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Work news ("工作动态").
DROP TABLE IF EXISTS wan_MoveMent;
CREATE TABLE wan_MoveMent (
  MoveMentID    INT AUTO_INCREMENT PRIMARY KEY,
  MoveMentTitle VARCHAR(255) NOT NULL DEFAULT '',
  MoveMentBody  MEDIUMTEXT   NOT NULL DEFAULT '',
  MoveMentTime  DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UserID        INT NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Guestbook and internal messages.
-- ToWho: 0 admin -> studio (UserID = the studio's wan_Users.UserID), 1 studio -> site
-- (UserID = the sending studio), 2 public guestbook (written by Pr_AddLeaveWord, UserID 0).
-- State: 0 unread, 1 read. IsReply: 0/1. ReplyUserID: the admin who replied (Pr_UpDateLeaveWord).
-- (No UserName here.)
DROP TABLE IF EXISTS wan_LeaveWord;
CREATE TABLE wan_LeaveWord (
  LeaveID      INT AUTO_INCREMENT PRIMARY KEY,
  NickName     VARCHAR(100) NOT NULL DEFAULT '',
  Email        VARCHAR(255) NOT NULL DEFAULT '',
  QQ           VARCHAR(50)  NOT NULL DEFAULT '',
  LeaveTitle   VARCHAR(255) NOT NULL DEFAULT '',
  LeaveBody    MEDIUMTEXT   NOT NULL DEFAULT '',
  LeaveTime    DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  ToWho        INT NOT NULL DEFAULT 0,
  UserID       INT NOT NULL DEFAULT 0,
  State        INT NOT NULL DEFAULT 0,
  IsReply      INT NOT NULL DEFAULT 0,
  ReplyContent MEDIUMTEXT   NOT NULL DEFAULT '',
  ReplyTime    DATETIME NULL,
  ReplyUserID  INT NOT NULL DEFAULT 0,
  KEY IX_wan_LeaveWord_UserID (UserID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Fixed texts: 1 order agreement, 2 studio registration terms, 3 GameOrder page, 4 bill/advert text.
DROP TABLE IF EXISTS wan_Agree;
CREATE TABLE wan_Agree (
  AgreeID   INT AUTO_INCREMENT PRIMARY KEY,
  AgreeBody MEDIUMTEXT   NOT NULL DEFAULT '',
  Intro     VARCHAR(255) NOT NULL DEFAULT '',
  Name      VARCHAR(50)  NOT NULL DEFAULT '',
  AgreeTime DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Join ("加盟") articles.
DROP TABLE IF EXISTS wan_Join;
CREATE TABLE wan_Join (
  JoinID    INT AUTO_INCREMENT PRIMARY KEY,
  JoinTitle VARCHAR(255) NOT NULL DEFAULT '',
  JoinBody  MEDIUMTEXT   NOT NULL DEFAULT '',
  JoinTime  DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP,
  Name      VARCHAR(50)  NOT NULL DEFAULT ''
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Online payment gateways: 1 the bank gateway (Receive.aspx), 2 the other one (Alipay.aspx).
-- OnlineIntro: partner id, OnlineAccount: seller account, OnlineKey: signing key, IsDefault 1 = on.
DROP TABLE IF EXISTS wan_OnlinePay;
CREATE TABLE wan_OnlinePay (
  OnlinePayID   INT AUTO_INCREMENT PRIMARY KEY,
  OnlineName    VARCHAR(100)  NOT NULL DEFAULT '',
  OnlineIntro   VARCHAR(1000) NOT NULL DEFAULT '',
  OnlineAccount VARCHAR(255)  NOT NULL DEFAULT '',
  OnlineKey     VARCHAR(255)  NOT NULL DEFAULT '',
  IsDefault     INT NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Online payment log. OnlineState: 0 sent to the gateway, 1 paid.
DROP TABLE IF EXISTS wan_Online;
CREATE TABLE wan_Online (
  OnlineID    INT AUTO_INCREMENT PRIMARY KEY,
  BusinessID  INT NOT NULL DEFAULT 0,
  PayName     VARCHAR(200) NOT NULL DEFAULT '',
  Money       DECIMAL(19,4) NOT NULL DEFAULT 0,
  OnlineState INT NOT NULL DEFAULT 0,
  OnlinePayID INT NOT NULL DEFAULT 0,
  OnlineTime  DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Payment methods (bank accounts shown to customers). IsDisabled 1 = shown on PayMoney.aspx.
DROP TABLE IF EXISTS wan_PayMent;
CREATE TABLE wan_PayMent (
  PayMentID     INT AUTO_INCREMENT PRIMARY KEY,
  PayMentName   VARCHAR(200) NOT NULL DEFAULT '',
  PayMentDetail MEDIUMTEXT   NOT NULL DEFAULT '',
  Url           VARCHAR(255) NOT NULL DEFAULT '',
  IsDefault     INT NOT NULL DEFAULT 0,
  IsDisabled    INT NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- Customer-service staff shown with their QQ numbers.
DROP TABLE IF EXISTS wan_Custom;
CREATE TABLE wan_Custom (
  CustomID INT AUTO_INCREMENT PRIMARY KEY,
  RealName VARCHAR(50) NOT NULL DEFAULT '',
  CustomQQ VARCHAR(50) NOT NULL DEFAULT ''
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
