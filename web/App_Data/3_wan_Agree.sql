-- Procedures called by the data class wan_Agree (web/Data/wan_Agree.cs): the fixed texts.
-- AgreeID 1 = order agreement, 2 = studio registration terms, 3 = GameOrder page text,
-- 4 = the bill / advertising text.
-- Parameters are in the order the C# caller adds them (the stand-in calls them positionally);
-- each is the caller's @name with a "p" prefix.

SET NAMES utf8mb4;
DELIMITER $$

DROP PROCEDURE IF EXISTS Pr_GetAgree $$
CREATE PROCEDURE Pr_GetAgree()
BEGIN
  SELECT AgreeID, AgreeBody, Intro, Name, AgreeTime FROM wan_Agree WHERE AgreeID = 1;
END $$

DROP PROCEDURE IF EXISTS Pr_GetAgreeSecond $$
CREATE PROCEDURE Pr_GetAgreeSecond()
BEGIN
  SELECT AgreeID, AgreeBody, Intro, Name, AgreeTime FROM wan_Agree WHERE AgreeID = 2;
END $$

DROP PROCEDURE IF EXISTS Pr_GetAgreeThird $$
CREATE PROCEDURE Pr_GetAgreeThird()
BEGIN
  SELECT AgreeID, AgreeBody, Intro, Name, AgreeTime FROM wan_Agree WHERE AgreeID = 3;
END $$

DROP PROCEDURE IF EXISTS Pr_GetAgreeForth $$
CREATE PROCEDURE Pr_GetAgreeForth()
BEGIN
  SELECT AgreeID, AgreeBody, Intro, Name, AgreeTime FROM wan_Agree WHERE AgreeID = 4;
END $$

DROP PROCEDURE IF EXISTS Pr_UpDateAgree $$
CREATE PROCEDURE Pr_UpDateAgree(IN pAgreeBody VARCHAR(6000))
BEGIN
  UPDATE wan_Agree SET AgreeBody = IFNULL(pAgreeBody, ''), AgreeTime = NOW() WHERE AgreeID = 1;
END $$

DROP PROCEDURE IF EXISTS Pr_UpDateAgreeForth $$
CREATE PROCEDURE Pr_UpDateAgreeForth(IN pAgreeBody VARCHAR(6000))
BEGIN
  UPDATE wan_Agree SET AgreeBody = IFNULL(pAgreeBody, ''), AgreeTime = NOW() WHERE AgreeID = 4;
END $$

-- Also records who edited it (the admin's name from the session).
DROP PROCEDURE IF EXISTS Pr_UpDateAgreeThird $$
CREATE PROCEDURE Pr_UpDateAgreeThird(IN pAgreeBody VARCHAR(6000), IN pName VARCHAR(50))
BEGIN
  UPDATE wan_Agree SET AgreeBody = IFNULL(pAgreeBody, ''), Name = IFNULL(pName, ''), AgreeTime = NOW()
  WHERE AgreeID = 3;
END $$

DELIMITER ;
