-- Procedures called by the data class Users (web/Data/Users.cs).
-- Parameters are in the order the C# caller adds them (the stand-in calls them positionally);
-- each is the caller's @name with a "p" prefix.

SET NAMES utf8mb4;
DELIMITER $$

-- Studio login (the front login control). Only approved studios (State = 1) are returned;
-- one waiting for approval or locked gets no row, as a wrong password does.
DROP PROCEDURE IF EXISTS Pr_GetUserLogin $$
CREATE PROCEDURE Pr_GetUserLogin(IN pUserName VARCHAR(50), IN pPassword VARCHAR(255))
BEGIN
  SELECT UserID, UserName, State, LoginTimes
  FROM wan_Users
  WHERE UserName = pUserName AND Password = pPassword AND State = 1;
END $$

-- Admin login (Admin/Login.aspx reads UserID, RoleID, UserName, LoginTimes).
DROP PROCEDURE IF EXISTS Pr_GetAdminLogin $$
CREATE PROCEDURE Pr_GetAdminLogin(IN pUserName VARCHAR(50), IN pPassword VARCHAR(255))
BEGIN
  SELECT UserID, RoleID, UserName, LoginTimes
  FROM wan_Admin
  WHERE UserName = pUserName AND Password = pPassword;
END $$

-- Records an admin login: the new login count, the IP and the time.
DROP PROCEDURE IF EXISTS Pr_AddAdminInfo $$
CREATE PROCEDURE Pr_AddAdminInfo(IN pUserID INT, IN pIp VARCHAR(200), IN pLoginTimes INT)
BEGIN
  UPDATE wan_Admin
  SET LoginTimes = pLoginTimes, LastLoginIP = pIp, LastLoginTime = NOW()
  WHERE UserID = pUserID;
END $$

-- 修改管理员的最后访问时间: records an admin logout.
DROP PROCEDURE IF EXISTS Pr_UpDateLoginOut $$
CREATE PROCEDURE Pr_UpDateLoginOut(IN pUserID INT)
BEGIN
  UPDATE wan_Admin SET LastLogoutTime = NOW() WHERE UserID = pUserID;
END $$

-- Studio profile (Users.AddUsers; Register.aspx, after Pr_AddUsers and Pr_GetUserID).
DROP PROCEDURE IF EXISTS Pr_AddPractice $$
CREATE PROCEDURE Pr_AddPractice(IN pUserID INT, IN pPracticeName VARCHAR(100), IN pAddressID INT,
  IN pPracticeSimple VARCHAR(50), IN pPracticeIntro MEDIUMTEXT, IN pPracticeRealName VARCHAR(50),
  IN pPracticeCardID VARCHAR(100), IN pPracticeQQ VARCHAR(50), IN pPracticePhone VARCHAR(50),
  IN pPracticeMobile VARCHAR(50), IN pPracticeEmail VARCHAR(255), IN pBankID INT,
  IN pPracticeBCardID VARCHAR(50))
BEGIN
  INSERT INTO wan_Practice (UserID, PracticeName, AddressID, PracticeSimple, PracticeIntro,
    PracticeRealName, PracticeCardID, PracticeQQ, PracticePhone, PracticeMobile, PracticeEmail,
    BankID, PracticeBCardID, PracticeUrl, CreateTime)
  VALUES (pUserID, IFNULL(pPracticeName, ''), IFNULL(pAddressID, 0), IFNULL(pPracticeSimple, ''),
    IFNULL(pPracticeIntro, ''), IFNULL(pPracticeRealName, ''), IFNULL(pPracticeCardID, ''),
    IFNULL(pPracticeQQ, ''), IFNULL(pPracticePhone, ''), IFNULL(pPracticeMobile, ''),
    IFNULL(pPracticeEmail, ''), IFNULL(pBankID, 0), IFNULL(pPracticeBCardID, ''), '', NOW());
END $$

-- New studio login; it waits for review (State 0).
DROP PROCEDURE IF EXISTS Pr_AddUsers $$
CREATE PROCEDURE Pr_AddUsers(IN pUserName VARCHAR(50), IN pPassword VARCHAR(255))
BEGIN
  INSERT INTO wan_Users (UserName, Password, State, CreateTime)
  VALUES (pUserName, pPassword, 0, NOW());
END $$

DROP PROCEDURE IF EXISTS Pr_GetUserID $$
CREATE PROCEDURE Pr_GetUserID(IN pUserName VARCHAR(50))
BEGIN
  SELECT UserID FROM wan_Users WHERE UserName = pUserName;
END $$

-- Studio names are not unique: the newest studio of that name comes first.
DROP PROCEDURE IF EXISTS Pr_GetPracticeID $$
CREATE PROCEDURE Pr_GetPracticeID(IN pPracticeName VARCHAR(100))
BEGIN
  SELECT PracticeID FROM wan_Practice WHERE PracticeName = pPracticeName ORDER BY PracticeID DESC;
END $$

-- 关联实践区和游戏: links a studio to a game; the studio's region is copied along for the
-- region filter of DLSearch.aspx.
DROP PROCEDURE IF EXISTS Pr_AddPGame $$
CREATE PROCEDURE Pr_AddPGame(IN pGameID INT, IN pGameName VARCHAR(100), IN pPracticeID INT)
BEGIN
  INSERT INTO wan_PGame (PracticeID, GameID, GameName, AddressID)
  VALUES (pPracticeID, pGameID, IFNULL(pGameName, ''),
    IFNULL((SELECT AddressID FROM wan_Practice WHERE PracticeID = pPracticeID LIMIT 1), 0));
END $$

-- Deletes a studio login together with its profile and game links (harmless for an unknown id).
DROP PROCEDURE IF EXISTS Pr_DeleteUser $$
CREATE PROCEDURE Pr_DeleteUser(IN pUserID INT)
BEGIN
  DELETE FROM wan_PGame WHERE PracticeID IN (SELECT PracticeID FROM wan_Practice WHERE UserID = pUserID);
  DELETE FROM wan_Practice WHERE UserID = pUserID;
  DELETE FROM wan_Users WHERE UserID = pUserID;
END $$

-- 所有的客服QQ
DROP PROCEDURE IF EXISTS Pr_GetCustomQQ $$
CREATE PROCEDURE Pr_GetCustomQQ()
BEGIN
  SELECT CustomID, RealName, CustomQQ FROM wan_Custom ORDER BY CustomID;
END $$

-- 添加用户登陆信息: records a studio login (the caller sends the login count as text).
DROP PROCEDURE IF EXISTS Pr_AddUsersInfo $$
CREATE PROCEDURE Pr_AddUsersInfo(IN pUserID INT, IN pIp VARCHAR(200), IN pLoginTimes VARCHAR(4))
BEGIN
  UPDATE wan_Users
  SET LoginTimes = CASE WHEN TRIM(pLoginTimes) REGEXP '^[0-9]+$' THEN CAST(TRIM(pLoginTimes) AS SIGNED)
                        ELSE LoginTimes + 1 END,
      LastLoginIP = IFNULL(pIp, ''), LastLoginTime = NOW()
  WHERE UserID = pUserID;
END $$

DROP PROCEDURE IF EXISTS Pr_GetCustomByID $$
CREATE PROCEDURE Pr_GetCustomByID(IN pCustomID INT)
BEGIN
  SELECT CustomID, RealName, CustomQQ FROM wan_Custom WHERE CustomID = pCustomID;
END $$

DROP PROCEDURE IF EXISTS Pr_UpDateCustom $$
CREATE PROCEDURE Pr_UpDateCustom(IN pCustomID INT, IN pRealName VARCHAR(50), IN pCustomQQ VARCHAR(50))
BEGIN
  UPDATE wan_Custom SET RealName = IFNULL(pRealName, ''), CustomQQ = IFNULL(pCustomQQ, '')
  WHERE CustomID = pCustomID;
END $$

DELIMITER ;
