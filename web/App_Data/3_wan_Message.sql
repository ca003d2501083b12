-- Procedures called by the data class wan_Message (web/Data/wan_Message.cs): quick order
-- requests ("拍单") left on the home page.
-- Parameters are in the order the C# caller adds them (the stand-in calls them positionally);
-- each is the caller's @name with a "p" prefix.
-- GameID may be 0 (the home page sends the dropdown index and index 0 is "选择游戏类型"), so the
-- game is joined with LEFT JOIN and an unknown game gives an empty GameName.

SET NAMES utf8mb4;
DELIMITER $$

-- 添加拍单信息
DROP PROCEDURE IF EXISTS Pr_AddMessage $$
CREATE PROCEDURE Pr_AddMessage(IN pMessageLine VARCHAR(100), IN pGameID INT, IN pMessageQQ VARCHAR(100),
  IN pMessagePhone VARCHAR(50), IN pMessageOrder MEDIUMTEXT)
BEGIN
  INSERT INTO wan_Message (MessageLine, GameID, MessageQQ, MessagePhone, MessageOrder, MessageTime)
  VALUES (IFNULL(pMessageLine, ''), IFNULL(pGameID, 0), IFNULL(pMessageQQ, ''), IFNULL(pMessagePhone, ''),
    IFNULL(pMessageOrder, ''), NOW());
END $$

-- 查询最新10条拍单资料
DROP PROCEDURE IF EXISTS Pr_GetMessageSearch $$
CREATE PROCEDURE Pr_GetMessageSearch()
BEGIN
  SELECT m.MessageID, m.MessageLine, m.GameID, IFNULL(g.GameName, '') AS GameName, m.MessageQQ,
         m.MessagePhone, m.MessageOrder, m.MessageTime
  FROM wan_Message m
  LEFT JOIN wan_Game g ON g.GameID = m.GameID
  ORDER BY m.MessageTime DESC, m.MessageID DESC
  LIMIT 10;
END $$

-- 查询单个拍单资料
DROP PROCEDURE IF EXISTS Pr_GetMessageSearchByID $$
CREATE PROCEDURE Pr_GetMessageSearchByID(IN pMessageID INT)
BEGIN
  SELECT m.MessageID, m.MessageLine, m.GameID, IFNULL(g.GameName, '') AS GameName, m.MessageQQ,
         m.MessagePhone, m.MessageOrder, m.MessageTime
  FROM wan_Message m
  LEFT JOIN wan_Game g ON g.GameID = m.GameID
  WHERE m.MessageID = pMessageID;
END $$

DELIMITER ;
