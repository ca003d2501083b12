-- Procedures called by the data class wan_Company (web/Data/wan_Company.cs).
-- Parameters are in the order the C# caller adds them (the stand-in calls them positionally);
-- each is the caller's @name with a "p" prefix.
-- wan_Company holds one row; the first one (lowest CompanyID) is the one read and written.
-- Pr_GetPracticeByID, which wan_Company.GetPracticeName also calls, is in 3_wan_Game.sql.

SET NAMES utf8mb4;
DELIMITER $$

-- 查询公司信息
DROP PROCEDURE IF EXISTS Pr_GetCompany $$
CREATE PROCEDURE Pr_GetCompany()
BEGIN
  SELECT CompanyID, CompanyName, CompanyInfo, CompanyPhone, CompanyQQ, CompanyEmail, CompanyFax,
         CompanyAddress, CompanyPost, CompanyPolice, CompanyTitle, Url
  FROM wan_Company ORDER BY CompanyID LIMIT 1;
END $$

-- 查询公司LOGO: Url is used as "~" + Url, so it is stored like /Picture/logo.gif.
DROP PROCEDURE IF EXISTS Pr_GetCompanyLogo $$
CREATE PROCEDURE Pr_GetCompanyLogo()
BEGIN
  SELECT Url FROM wan_Company ORDER BY CompanyID LIMIT 1;
END $$

-- 查询公司信息 仅电话信息
DROP PROCEDURE IF EXISTS Pr_GetCompanyPhone $$
CREATE PROCEDURE Pr_GetCompanyPhone()
BEGIN
  SELECT CompanyPhone FROM wan_Company ORDER BY CompanyID LIMIT 1;
END $$

-- 绑定网页公司名称
DROP PROCEDURE IF EXISTS Pr_GetCompanyName $$
CREATE PROCEDURE Pr_GetCompanyName()
BEGIN
  SELECT CompanyName FROM wan_Company ORDER BY CompanyID LIMIT 1;
END $$

-- 在线QQ
DROP PROCEDURE IF EXISTS Pr_GetCompanyQQ $$
CREATE PROCEDURE Pr_GetCompanyQQ()
BEGIN
  SELECT CompanyQQ FROM wan_Company ORDER BY CompanyID LIMIT 1;
END $$

-- 查看诊所公告: a studio's own notices (wan_PrNotice is keyed by the studio's wan_Users.UserID).
DROP PROCEDURE IF EXISTS Pr_GetPracticeNotice $$
CREATE PROCEDURE Pr_GetPracticeNotice(IN pPracticeID INT)
BEGIN
  CALL Pr_GetPracticeNoticeByPracticeID(pPracticeID);
END $$

-- 根据公告ID查看诊所公告
DROP PROCEDURE IF EXISTS Pr_GetPracticeNoticeByID $$
CREATE PROCEDURE Pr_GetPracticeNoticeByID(IN pNoticeID INT)
BEGIN
  SELECT NoticeID, NoticeTitle, NoticeBody, NoticeTime, UserID
  FROM wan_PrNotice WHERE NoticeID = pNoticeID;
END $$

DELIMITER ;
