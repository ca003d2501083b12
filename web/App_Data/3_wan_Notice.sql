-- Procedures called by the data class wan_Notice (web/Data/wan_Notice.cs): site notices,
-- studio notices and work news.
-- Parameters are in the order the C# caller adds them (the stand-in calls them positionally);
-- each is the caller's @name with a "p" prefix.

SET NAMES utf8mb4;
DELIMITER $$

DROP PROCEDURE IF EXISTS Pr_GetNoticeByID $$
CREATE PROCEDURE Pr_GetNoticeByID(IN pNoticeID INT)
BEGIN
  SELECT NoticeID, NoticeTitle, NoticeBody, NoticeTime, UserID FROM wan_Notice WHERE NoticeID = pNoticeID;
END $$

-- The newest notices (home page and master page).
DROP PROCEDURE IF EXISTS Pr_GetNotice $$
CREATE PROCEDURE Pr_GetNotice()
BEGIN
  SELECT NoticeID, NoticeTitle, NoticeTime FROM wan_Notice ORDER BY NoticeID DESC LIMIT 5;
END $$

-- Every notice, newest first.
DROP PROCEDURE IF EXISTS Pr_GetNoticeAll $$
CREATE PROCEDURE Pr_GetNoticeAll()
BEGIN
  SELECT NoticeID, NoticeTitle, NoticeBody, NoticeTime, UserID FROM wan_Notice ORDER BY NoticeID DESC;
END $$

DROP PROCEDURE IF EXISTS Pr_DeleteNotice $$
CREATE PROCEDURE Pr_DeleteNotice(IN pNoticeID INT)
BEGIN
  DELETE FROM wan_Notice WHERE NoticeID = pNoticeID;
END $$

DROP PROCEDURE IF EXISTS Pr_UpDateNotice $$
CREATE PROCEDURE Pr_UpDateNotice(IN pNoticeID INT, IN pNoticeTitle VARCHAR(200), IN pNoticeBody VARCHAR(6000), IN pUserID INT)
BEGIN
  UPDATE wan_Notice
  SET NoticeTitle = IFNULL(pNoticeTitle, ''), NoticeBody = IFNULL(pNoticeBody, ''), UserID = IFNULL(pUserID, 0)
  WHERE NoticeID = pNoticeID;
END $$

DROP PROCEDURE IF EXISTS Pr_AddNotice $$
CREATE PROCEDURE Pr_AddNotice(IN pUserID INT, IN pNoticeTitle VARCHAR(200), IN pNoticeBody VARCHAR(6000))
BEGIN
  INSERT INTO wan_Notice (NoticeTitle, NoticeBody, NoticeTime, UserID)
  VALUES (IFNULL(pNoticeTitle, ''), IFNULL(pNoticeBody, ''), NOW(), IFNULL(pUserID, 0));
END $$

-- A studio's own notices (wan_PrNotice is keyed by the studio's wan_Users.UserID), newest first.
DROP PROCEDURE IF EXISTS Pr_GetPracticeNoticeByPracticeID $$
CREATE PROCEDURE Pr_GetPracticeNoticeByPracticeID(IN pPracticeID INT)
BEGIN
  SELECT n.NoticeID, n.NoticeTitle, n.NoticeBody, n.NoticeTime, n.UserID, p.PracticeID, p.PracticeName
  FROM wan_PrNotice n
  INNER JOIN wan_Practice p ON p.UserID = n.UserID
  WHERE p.PracticeID = pPracticeID
  ORDER BY n.NoticeID DESC;
END $$

-- One work-news item (MoveMent.aspx).
DROP PROCEDURE IF EXISTS Pr_GetMoveMentByMentID $$
CREATE PROCEDURE Pr_GetMoveMentByMentID(IN pMoveMentID INT)
BEGIN
  CALL Pr_GetMoveMentByID(pMoveMentID);
END $$

-- Every work-news title, newest first (AllMoveMent.aspx).
DROP PROCEDURE IF EXISTS Pr_GetMoveMentTitle $$
CREATE PROCEDURE Pr_GetMoveMentTitle()
BEGIN
  SELECT MoveMentID, MoveMentTitle, MoveMentTime FROM wan_MoveMent ORDER BY MoveMentID DESC;
END $$

DELIMITER ;
