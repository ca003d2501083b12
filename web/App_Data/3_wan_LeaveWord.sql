-- Procedures called by the data class wan_LeaveWord (web/Data/wan_LeaveWord.cs): the public
-- guestbook, plus the five newest work-news items.
-- Parameters are in the order the C# caller adds them (the stand-in calls them positionally);
-- each is the caller's @name with a "p" prefix.
-- wan_LeaveWord also carries internal messages (ToWho 0 admin -> studio, 1 studio -> site, written
-- by inline SQL); guestbook entries are ToWho = 2 and only those are listed here.

SET NAMES utf8mb4;
DELIMITER $$

-- 所有留言: the public guestbook, newest first.
DROP PROCEDURE IF EXISTS Pr_GetLeaveWord $$
CREATE PROCEDURE Pr_GetLeaveWord()
BEGIN
  SELECT LeaveID, NickName, Email, QQ, LeaveTitle, LeaveBody, LeaveTime, State, IsReply,
         ReplyContent, ReplyTime
  FROM wan_LeaveWord WHERE ToWho = 2 ORDER BY LeaveID DESC;
END $$

-- 插入留言: a guestbook entry (ToWho 2, no user, unread, not replied).
DROP PROCEDURE IF EXISTS Pr_AddLeaveWord $$
CREATE PROCEDURE Pr_AddLeaveWord(IN pNickName VARCHAR(100), IN pEmail VARCHAR(255), IN pQQ VARCHAR(50),
  IN pLeaveTitle VARCHAR(100), IN pLeaveBody VARCHAR(6000))
BEGIN
  INSERT INTO wan_LeaveWord (NickName, Email, QQ, LeaveTitle, LeaveBody, LeaveTime, ToWho, UserID,
    State, IsReply, ReplyContent)
  VALUES (IFNULL(pNickName, ''), IFNULL(pEmail, ''), IFNULL(pQQ, ''), IFNULL(pLeaveTitle, ''),
    IFNULL(pLeaveBody, ''), NOW(), 2, 0, 0, 0, '');
END $$

-- 所有留言: the guestbook for the back office, newest first, every column.
DROP PROCEDURE IF EXISTS Pr_GetLeaveWordAll $$
CREATE PROCEDURE Pr_GetLeaveWordAll()
BEGIN
  SELECT LeaveID, NickName, Email, QQ, LeaveTitle, LeaveBody, LeaveTime, ToWho, UserID, State,
         IsReply, ReplyContent, ReplyTime, ReplyUserID
  FROM wan_LeaveWord WHERE ToWho = 2 ORDER BY LeaveID DESC;
END $$

-- 删除留言
DROP PROCEDURE IF EXISTS Pr_DeleteLeaveWord $$
CREATE PROCEDURE Pr_DeleteLeaveWord(IN pLeaveID INT)
BEGIN
  DELETE FROM wan_LeaveWord WHERE LeaveID = pLeaveID;
END $$

-- 回复: stores the reply, its time and the replying admin, and marks the entry replied.
-- (The caller passes the name with a trailing space; the stand-in trims it.)
DROP PROCEDURE IF EXISTS Pr_UpDateLeaveWord $$
CREATE PROCEDURE Pr_UpDateLeaveWord(IN pLeaveID INT, IN pReplyContent VARCHAR(100), IN pUserID INT)
BEGIN
  UPDATE wan_LeaveWord
  SET ReplyContent = IFNULL(pReplyContent, ''), IsReply = 1, ReplyTime = NOW(),
      ReplyUserID = IFNULL(pUserID, 0)
  WHERE LeaveID = pLeaveID;
END $$

-- 根据ID查询留言 （回复的时候要加载留言的标题和内容）
DROP PROCEDURE IF EXISTS Pr_GetLeaveWordByID $$
CREATE PROCEDURE Pr_GetLeaveWordByID(IN pLeaveID INT)
BEGIN
  SELECT LeaveID, NickName, Email, QQ, LeaveTitle, LeaveBody, LeaveTime, ToWho, UserID, State,
         IsReply, ReplyContent, ReplyTime, ReplyUserID
  FROM wan_LeaveWord WHERE LeaveID = pLeaveID;
END $$

-- The five newest work-news items (home page "工作动态"; it reads wan_MoveMent).
DROP PROCEDURE IF EXISTS Pr_GetMoveMentTop5 $$
CREATE PROCEDURE Pr_GetMoveMentTop5()
BEGIN
  SELECT MoveMentID, MoveMentTitle, MoveMentTime FROM wan_MoveMent ORDER BY MoveMentID DESC LIMIT 5;
END $$

DELIMITER ;
