-- Procedures called by the data class wan_Business (web/Data/wan_Business.cs).
-- Parameters are in the order the C# caller adds them (the stand-in calls them positionally);
-- each is the caller's @name with a "p" prefix.
-- Order lists return one column set (no customer contact data); the single-order procedures
-- return every column. GameName comes from wan_Game, UserName from wan_Admin (the reviewer).

SET NAMES utf8mb4;
DELIMITER $$

-- 插入生意单 (Order.aspx). New orders wait for review (ShengHe 0). DelayTime arrives as text:
-- blank counts as 0 days, anything else must be a whole number (the lists int.Parse it).
DROP PROCEDURE IF EXISTS Pr_AddBusiness $$
CREATE PROCEDURE Pr_AddBusiness(IN pGameID INT, IN pGameMessage VARCHAR(500), IN pBGameID VARCHAR(50),
  IN pGameTask VARCHAR(200), IN pDelayTime VARCHAR(50), IN pGameStart DATETIME, IN pModeTime VARCHAR(50),
  IN pQQ VARCHAR(20), IN pMobile VARCHAR(20), IN pPhone VARCHAR(20), IN pPracticeName VARCHAR(200),
  IN pPracticeID INT, IN pPay DECIMAL(19,4), IN pCard VARCHAR(50), IN pAgreemet MEDIUMTEXT)
BEGIN
  DECLARE vDelay INT DEFAULT 0;
  IF pDelayTime IS NULL OR TRIM(pDelayTime) = '' THEN
    SET vDelay = 0;
  ELSEIF TRIM(pDelayTime) REGEXP '^[+-]?[0-9]{1,9}$' THEN
    SET vDelay = CAST(TRIM(pDelayTime) AS SIGNED);
  ELSE
    SIGNAL SQLSTATE '22018' SET MESSAGE_TEXT = 'DelayTime must be a whole number of days';
  END IF;
  INSERT INTO wan_Business (GameID, GameMessage, BGameID, GameTask, DelayTime, GameStart, ModeTime,
    QQ, Mobile, Phone, PracticeName, PracticeID, Pay, Card, Agreemet, CreateTime, ShengHe, State,
    JieSuan, UserID)
  VALUES (pGameID, IFNULL(pGameMessage, ''), IFNULL(pBGameID, ''), IFNULL(pGameTask, ''), vDelay,
    IFNULL(pGameStart, NOW()), IFNULL(pModeTime, ''), IFNULL(pQQ, ''), IFNULL(pMobile, ''),
    IFNULL(pPhone, ''), IFNULL(pPracticeName, ''), IFNULL(pPracticeID, 0), IFNULL(pPay, 0),
    IFNULL(pCard, ''), IFNULL(pAgreemet, ''), NOW(), 0, 0, 0, 0);
END $$

-- 查询所有生意单列表（请求成功的）: every approved order, newest first (home page grid).
DROP PROCEDURE IF EXISTS Pr_GetBusiness $$
CREATE PROCEDURE Pr_GetBusiness()
BEGIN
  SELECT b.BusinessID, b.GameID, IFNULL(g.GameName, '') AS GameName, b.GameMessage, b.GameTask,
         b.DelayTime, b.GameStart, b.ModeTime, b.PracticeID, b.PracticeName, b.Pay, b.Card,
         b.CreateTime, b.ShengHe, b.State, b.JieSuan
  FROM wan_Business b
  LEFT JOIN wan_Game g ON g.GameID = b.GameID
  WHERE b.ShengHe = 1
  ORDER BY b.BusinessID DESC;
END $$

-- 在诊所页面 根据PracticeID查询生意单: approved orders of one studio (id sent as VarChar 20).
DROP PROCEDURE IF EXISTS Pr_GetBusinessByPracticeID $$
CREATE PROCEDURE Pr_GetBusinessByPracticeID(IN pPracticeID VARCHAR(20))
BEGIN
  SELECT b.BusinessID, b.GameID, IFNULL(g.GameName, '') AS GameName, b.GameMessage, b.GameTask,
         b.DelayTime, b.GameStart, b.ModeTime, b.PracticeID, b.PracticeName, b.Pay, b.Card,
         b.CreateTime, b.ShengHe, b.State, b.JieSuan
  FROM wan_Business b
  LEFT JOIN wan_Game g ON g.GameID = b.GameID
  WHERE b.PracticeID = pPracticeID AND b.ShengHe = 1
  ORDER BY b.BusinessID DESC;
END $$

-- The status fields of one order (the State(int) helpers of GameSearch and Admin/wanPay).
DROP PROCEDURE IF EXISTS Pr_GetBusinessTwo $$
CREATE PROCEDURE Pr_GetBusinessTwo(IN pBusinessID INT)
BEGIN
  SELECT BusinessID, GameStart, State, GameTask, DelayTime, ShengHe
  FROM wan_Business WHERE BusinessID = pBusinessID;
END $$

-- 删除编号为BusinessID的一条生意单
DROP PROCEDURE IF EXISTS Pr_DeleteBusiness $$
CREATE PROCEDURE Pr_DeleteBusiness(IN pBusinessID INT)
BEGIN
  DELETE FROM wan_Business WHERE BusinessID = pBusinessID;
END $$

-- 审核: sets the review flag and records the reviewing admin.
DROP PROCEDURE IF EXISTS Pr_UpDateShengHe $$
CREATE PROCEDURE Pr_UpDateShengHe(IN pBusinessID INT, IN pShengHe INT, IN pUserID INT)
BEGIN
  UPDATE wan_Business SET ShengHe = pShengHe, UserID = pUserID WHERE BusinessID = pBusinessID;
END $$

-- 通过生意单序号查询生意单: one order, every column (Admin/dd.aspx, Admin/wanPay).
DROP PROCEDURE IF EXISTS Pr_GetBusinessByBusinessID $$
CREATE PROCEDURE Pr_GetBusinessByBusinessID(IN pBusinessID INT)
BEGIN
  CALL Pr_GetDetails(pBusinessID);
END $$

-- 显示生意单详细信息 (Details.aspx): one order with its game name and the reviewing admin's
-- name as UserName (empty while nobody has reviewed it).
DROP PROCEDURE IF EXISTS Pr_GetDetails $$
CREATE PROCEDURE Pr_GetDetails(IN pBusinessID INT)
BEGIN
  SELECT b.BusinessID, b.GameID, IFNULL(g.GameName, '') AS GameName, b.GameMessage, b.BGameID,
         b.GameTask, b.DelayTime, b.GameStart, b.ModeTime, b.QQ, b.Mobile, b.Phone, b.PracticeName,
         b.PracticeID, b.Pay, b.Card, b.Agreemet, b.CreateTime, b.ShengHe, b.State, b.JieSuan,
         b.UserID, IFNULL(a.UserName, '') AS UserName
  FROM wan_Business b
  LEFT JOIN wan_Game g ON g.GameID = b.GameID
  LEFT JOIN wan_Admin a ON a.UserID = b.UserID
  WHERE b.BusinessID = pBusinessID;
END $$

-- One payment method, if it is shown (the home page shows methods 1, 2 and 3).
DROP PROCEDURE IF EXISTS Pr_GetBankShow $$
CREATE PROCEDURE Pr_GetBankShow(IN pPayMentID INT)
BEGIN
  SELECT PayMentID, PayMentName, PayMentDetail, Url, IsDefault, IsDisabled
  FROM wan_PayMent WHERE PayMentID = pPayMentID AND IsDisabled = 1;
END $$

DELIMITER ;
