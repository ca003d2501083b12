-- Procedures called by the data class wan_Game (web/Data/wan_Game.cs); Pr_GetPracticeByID is
-- also called by wan_Company.GetPracticeName.
-- Parameters are in the order the C# caller adds them (the stand-in calls them positionally);
-- each is the caller's @name with a "p" prefix.
-- Studio lists show approved studios only (wan_Users.State = 1), as the inline SQL of DLSearch does.

SET NAMES utf8mb4;
DELIMITER $$

-- 获取游戏: ordered by GameID, because the pages take list position + 1 as the GameID.
DROP PROCEDURE IF EXISTS Pr_GetGame $$
CREATE PROCEDURE Pr_GetGame()
BEGIN
  SELECT GameID, GameName, GameRank, GameNum FROM wan_Game ORDER BY GameID;
END $$

-- One studio: every profile column, its region and bank names, login name and review state.
DROP PROCEDURE IF EXISTS Pr_GetPracticeByID $$
CREATE PROCEDURE Pr_GetPracticeByID(IN pPracticeID INT)
BEGIN
  SELECT p.PracticeID, p.UserID, u.UserName, u.State, p.PracticeName, p.AddressID,
         IFNULL(a.AddressName, '') AS AddressName, p.PracticeSimple, p.PracticeIntro,
         p.PracticeRealName, p.PracticeCardID, p.PracticeQQ, p.PracticePhone, p.PracticeMobile,
         p.PracticeEmail, p.BankID, IFNULL(b.BankName, '') AS BankName, p.PracticeBCardID,
         p.PracticeUrl, p.CreateTime
  FROM wan_Practice p
  LEFT JOIN wan_Users u ON u.UserID = p.UserID
  LEFT JOIN wan_Address a ON a.AddressID = p.AddressID
  LEFT JOIN wan_Bank b ON b.BankID = p.BankID
  WHERE p.PracticeID = pPracticeID;
END $$

DROP PROCEDURE IF EXISTS Pr_DeleteGame $$
CREATE PROCEDURE Pr_DeleteGame(IN pGameID INT)
BEGIN
  DELETE FROM wan_Game WHERE GameID = pGameID;
END $$

DROP PROCEDURE IF EXISTS Pr_UpDateGame $$
CREATE PROCEDURE Pr_UpDateGame(IN pGameID INT, IN pGameName VARCHAR(100), IN pGameRank INT)
BEGIN
  UPDATE wan_Game SET GameName = IFNULL(pGameName, ''), GameRank = IFNULL(pGameRank, 0)
  WHERE GameID = pGameID;
END $$

DROP PROCEDURE IF EXISTS Pr_GetGameByID $$
CREATE PROCEDURE Pr_GetGameByID(IN pGameID INT)
BEGIN
  SELECT GameID, GameName, GameRank, GameNum FROM wan_Game WHERE GameID = pGameID;
END $$

DROP PROCEDURE IF EXISTS Pr_AddGame $$
CREATE PROCEDURE Pr_AddGame(IN pGameName VARCHAR(100), IN pGameRank INT)
BEGIN
  INSERT INTO wan_Game (GameName, GameRank, GameNum) VALUES (IFNULL(pGameName, ''), IFNULL(pGameRank, 0), 0);
END $$

-- The games a studio levels (DLSearch.aspx fills a per-row dropdown: GameID / GameName).
DROP PROCEDURE IF EXISTS Pr_GetPGameByID $$
CREATE PROCEDURE Pr_GetPGameByID(IN pPracticeID INT)
BEGIN
  SELECT GameID, GameName FROM wan_PGame WHERE PracticeID = pPracticeID ORDER BY GameID;
END $$

DELIMITER ;
