-- Procedures called by the data class wan_Join (web/Data/wan_Join.cs): join articles, online
-- payment gateways, payment methods, regions and banks.
-- Parameters are in the order the C# caller adds them (the stand-in calls them positionally);
-- each is the caller's @name with a "p" prefix.

SET NAMES utf8mb4;
DELIMITER $$

DROP PROCEDURE IF EXISTS Pr_GetJoin $$
CREATE PROCEDURE Pr_GetJoin()
BEGIN
  SELECT JoinID, JoinTitle, JoinTime, Name FROM wan_Join ORDER BY JoinID;
END $$

-- Turns one gateway on (1) or off (0); the other gateway keeps its own flag.
DROP PROCEDURE IF EXISTS Pr_UpDateOnlineIsDefault $$
CREATE PROCEDURE Pr_UpDateOnlineIsDefault(IN pOnlinePayID INT, IN pIsDefault INT)
BEGIN
  UPDATE wan_OnlinePay SET IsDefault = IFNULL(pIsDefault, 0) WHERE OnlinePayID = pOnlinePayID;
END $$

DROP PROCEDURE IF EXISTS Pr_GetOnlinePay $$
CREATE PROCEDURE Pr_GetOnlinePay()
BEGIN
  SELECT OnlinePayID, OnlineName, OnlineIntro, OnlineAccount, OnlineKey, IsDefault
  FROM wan_OnlinePay ORDER BY OnlinePayID;
END $$

DROP PROCEDURE IF EXISTS Pr_GetOnlinePayByID $$
CREATE PROCEDURE Pr_GetOnlinePayByID(IN pOnlinePayID INT)
BEGIN
  SELECT OnlinePayID, OnlineName, OnlineIntro, OnlineAccount, OnlineKey, IsDefault
  FROM wan_OnlinePay WHERE OnlinePayID = pOnlinePayID;
END $$

DROP PROCEDURE IF EXISTS Pr_UpDateOnPay $$
CREATE PROCEDURE Pr_UpDateOnPay(IN pOnlinePayID INT, IN pOnlineIntro VARCHAR(1000),
  IN pOnlineAccount VARCHAR(255), IN pOnlineKey VARCHAR(255))
BEGIN
  UPDATE wan_OnlinePay
  SET OnlineIntro = IFNULL(pOnlineIntro, ''), OnlineAccount = IFNULL(pOnlineAccount, ''),
      OnlineKey = IFNULL(pOnlineKey, '')
  WHERE OnlinePayID = pOnlinePayID;
END $$

DROP PROCEDURE IF EXISTS Pr_GetPayMent $$
CREATE PROCEDURE Pr_GetPayMent()
BEGIN
  SELECT PayMentID, PayMentName, PayMentDetail, Url, IsDefault, IsDisabled
  FROM wan_PayMent ORDER BY PayMentID;
END $$

-- Regions, ordered by AddressID (the pages take list position + 1 as the AddressID).
DROP PROCEDURE IF EXISTS Pr_GetAddress $$
CREATE PROCEDURE Pr_GetAddress()
BEGIN
  SELECT AddressID, AddressName FROM wan_Address ORDER BY AddressID;
END $$

-- Banks, ordered by BankID (the pages take list position + 1 as the BankID).
DROP PROCEDURE IF EXISTS Pr_GetBank $$
CREATE PROCEDURE Pr_GetBank()
BEGIN
  SELECT BankID, BankName FROM wan_Bank ORDER BY BankID;
END $$

DROP PROCEDURE IF EXISTS Pr_GetPayMentByID $$
CREATE PROCEDURE Pr_GetPayMentByID(IN pPayMentID INT)
BEGIN
  SELECT PayMentID, PayMentName, PayMentDetail, Url, IsDefault, IsDisabled
  FROM wan_PayMent WHERE PayMentID = pPayMentID;
END $$

-- 更新支付工具: name, details and a new picture (note the caller's order: Url first).
DROP PROCEDURE IF EXISTS Pr_UpDatePayMentPicture $$
CREATE PROCEDURE Pr_UpDatePayMentPicture(IN pUrl VARCHAR(255), IN pPayMentID INT,
  IN pPayMentName VARCHAR(200), IN pPayMentDetail TEXT)
BEGIN
  UPDATE wan_PayMent
  SET Url = IFNULL(pUrl, ''), PayMentName = IFNULL(pPayMentName, ''), PayMentDetail = IFNULL(pPayMentDetail, '')
  WHERE PayMentID = pPayMentID;
END $$

-- The same without a new picture.
DROP PROCEDURE IF EXISTS Pr_UpDatePayMentPicture1 $$
CREATE PROCEDURE Pr_UpDatePayMentPicture1(IN pPayMentID INT, IN pPayMentName VARCHAR(200), IN pPayMentDetail TEXT)
BEGIN
  UPDATE wan_PayMent
  SET PayMentName = IFNULL(pPayMentName, ''), PayMentDetail = IFNULL(pPayMentDetail, '')
  WHERE PayMentID = pPayMentID;
END $$

DROP PROCEDURE IF EXISTS Pr_UpDatePayMentIsDefault $$
CREATE PROCEDURE Pr_UpDatePayMentIsDefault(IN pPayMentID INT, IN pIsDefault INT)
BEGIN
  UPDATE wan_PayMent SET IsDefault = IFNULL(pIsDefault, 0) WHERE PayMentID = pPayMentID;
END $$

-- IsDisabled 1 = shown on PayMoney.aspx, 0 = hidden.
DROP PROCEDURE IF EXISTS Pr_UpDatePayMentIsDisabled $$
CREATE PROCEDURE Pr_UpDatePayMentIsDisabled(IN pPayMentID INT, IN pIsDisabled INT)
BEGIN
  UPDATE wan_PayMent SET IsDisabled = IFNULL(pIsDisabled, 0) WHERE PayMentID = pPayMentID;
END $$

DROP PROCEDURE IF EXISTS Pr_GetJoinByID $$
CREATE PROCEDURE Pr_GetJoinByID(IN pJoinID INT)
BEGIN
  SELECT JoinID, JoinTitle, JoinBody, JoinTime, Name FROM wan_Join WHERE JoinID = pJoinID;
END $$

DELIMITER ;
