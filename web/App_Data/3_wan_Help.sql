-- Procedures called by the data class wan_Help (web/Data/wan_Help.cs): help entries and
-- work news (wan_MoveMent).
-- Parameters are in the order the C# caller adds them (the stand-in calls them positionally);
-- each is the caller's @name with a "p" prefix.
-- wan_Help.ToWho: 0 = the public site, 1 = studios (the user centre lists ToWho = 1 itself).

SET NAMES utf8mb4;
DELIMITER $$

-- Every help entry, newest first (the public help list and the admin help page both use it,
-- and the admin page must reach every entry).
DROP PROCEDURE IF EXISTS Pr_GetHelp $$
CREATE PROCEDURE Pr_GetHelp()
BEGIN
  SELECT HelpID, HelpTitle, HelpBody, ToWho, UserID, CreateTime FROM wan_Help ORDER BY HelpID DESC;
END $$

-- The five newest public help entries (home page and master page).
DROP PROCEDURE IF EXISTS Pr_GetHelpTop5 $$
CREATE PROCEDURE Pr_GetHelpTop5()
BEGIN
  SELECT HelpID, HelpTitle, CreateTime FROM wan_Help WHERE ToWho = 0 ORDER BY HelpID DESC LIMIT 5;
END $$

DROP PROCEDURE IF EXISTS Pr_AddHelp $$
CREATE PROCEDURE Pr_AddHelp(IN pUserID INT, IN pHelpTitle VARCHAR(200), IN pHelpBody VARCHAR(6000), IN pToWho INT)
BEGIN
  INSERT INTO wan_Help (HelpTitle, HelpBody, ToWho, UserID, CreateTime)
  VALUES (IFNULL(pHelpTitle, ''), IFNULL(pHelpBody, ''), IFNULL(pToWho, 0), IFNULL(pUserID, 0), NOW());
END $$

DROP PROCEDURE IF EXISTS Pr_DeleteHelp $$
CREATE PROCEDURE Pr_DeleteHelp(IN pHelpID INT)
BEGIN
  DELETE FROM wan_Help WHERE HelpID = pHelpID;
END $$

-- 修改帮助
DROP PROCEDURE IF EXISTS Pr_UpDateHelp $$
CREATE PROCEDURE Pr_UpDateHelp(IN pHelpID INT, IN pHelpTitle VARCHAR(100), IN pHelpBody VARCHAR(6000))
BEGIN
  UPDATE wan_Help SET HelpTitle = IFNULL(pHelpTitle, ''), HelpBody = IFNULL(pHelpBody, '')
  WHERE HelpID = pHelpID;
END $$

DROP PROCEDURE IF EXISTS Pr_GetHelpByID $$
CREATE PROCEDURE Pr_GetHelpByID(IN pHelpID INT)
BEGIN
  SELECT HelpID, HelpTitle, HelpBody, ToWho, UserID, CreateTime FROM wan_Help WHERE HelpID = pHelpID;
END $$

-- Every work-news item, newest first (admin list).
DROP PROCEDURE IF EXISTS Pr_GetMoveMent $$
CREATE PROCEDURE Pr_GetMoveMent()
BEGIN
  SELECT MoveMentID, MoveMentTitle, MoveMentBody, MoveMentTime, UserID
  FROM wan_MoveMent ORDER BY MoveMentID DESC;
END $$

DROP PROCEDURE IF EXISTS Pr_DeleteMoveMent $$
CREATE PROCEDURE Pr_DeleteMoveMent(IN pMoveMentID INT)
BEGIN
  DELETE FROM wan_MoveMent WHERE MoveMentID = pMoveMentID;
END $$

-- 修改动态
DROP PROCEDURE IF EXISTS Pr_UpDateMoveMent $$
CREATE PROCEDURE Pr_UpDateMoveMent(IN pMoveMentID INT, IN pMoveMentTitle VARCHAR(100),
  IN pMoveMentBody MEDIUMTEXT, IN pUserID INT)
BEGIN
  UPDATE wan_MoveMent
  SET MoveMentTitle = IFNULL(pMoveMentTitle, ''), MoveMentBody = IFNULL(pMoveMentBody, ''),
      UserID = IFNULL(pUserID, 0)
  WHERE MoveMentID = pMoveMentID;
END $$

DROP PROCEDURE IF EXISTS Pr_GetMoveMentByID $$
CREATE PROCEDURE Pr_GetMoveMentByID(IN pMoveMentID INT)
BEGIN
  SELECT MoveMentID, MoveMentTitle, MoveMentBody, MoveMentTime, UserID
  FROM wan_MoveMent WHERE MoveMentID = pMoveMentID;
END $$

DROP PROCEDURE IF EXISTS Pr_AddMoveMent $$
CREATE PROCEDURE Pr_AddMoveMent(IN pMoveMentTitle VARCHAR(100), IN pMoveMentBody MEDIUMTEXT, IN pUserID INT)
BEGIN
  INSERT INTO wan_MoveMent (MoveMentTitle, MoveMentBody, MoveMentTime, UserID)
  VALUES (IFNULL(pMoveMentTitle, ''), IFNULL(pMoveMentBody, ''), NOW(), IFNULL(pUserID, 0));
END $$

DELIMITER ;
