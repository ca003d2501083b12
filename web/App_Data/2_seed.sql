-- Seed rows the site needs before anyone can use it. Placeholder content only; no games, orders
-- or studios (tests make their own). Load after 1_tables.sql.

SET NAMES utf8mb4;

-- Admin group 1 may open every back-office page: RoleNo lists every number the pages pass to
-- AdminSite.AdminRole(n), wrapped in commas as AdminRole expects.
INSERT INTO wan_Role (RoleID, RoleName, RoleNo) VALUES
(1, '超级管理员', ',1000,1001,1002,1003,1004,1005,1006,1007,1008,1009,1010,1011,2000,2001,2002,3000,3001,3002,3003,3004,4000,4001,5000,5001,6001,');

-- The first admin: admin / admin. Password as Users.Encrypt stores it: MD5 of the UTF-16LE text,
-- upper-case hex pairs joined by '-'.
INSERT INTO wan_Admin (UserID, UserName, Password, RoleID, LoginTimes) VALUES
(1, 'admin', '19-A2-85-41-44-B6-3A-8F-76-17-A6-F2-25-01-9B-12', 1, 0);

-- The default style (the Win theme; it cannot be deleted from the style page).
INSERT INTO wang_Style (StyleID, StylePic, StyleTitle, StylePath, IsDefault) VALUES
(1, '../Picture/x_Win.gif', '默认风格', 'Win', 1);

-- The company row.
INSERT INTO wan_Company (CompanyID, CompanyName, CompanyInfo, CompanyPhone, CompanyQQ, CompanyEmail,
  CompanyFax, CompanyAddress, CompanyPost, CompanyPolice, CompanyTitle, Url) VALUES
(1, '示例游戏代练有限公司', '示例游戏代练有限公司提供网络游戏代练服务。', '010-12345678', '10001',
 'service@example.com', '010-12345679', '北京市示例区示例路1号', '100000', '00000000',
 '示例游戏代练网', '/Picture/logo.gif');

-- Fixed texts 1-4.
INSERT INTO wan_Agree (AgreeID, AgreeBody, Intro, Name) VALUES
(1, '代练协议：下单即表示您同意本站的代练服务条款。', '代练协议', 'admin'),
(2, '加盟注册条款：注册成为本站代练工作室前，请阅读并同意本条款。', '加盟注册条款', 'admin'),
(3, '游戏下单说明：请如实填写游戏信息与代练要求。', '游戏下单说明', 'admin'),
(4, '发票说明：如需发票，请联系客服。', '发票说明', 'admin');

-- Banks (IDs contiguous from 1).
INSERT INTO wan_Bank (BankID, BankName) VALUES
(1, '中国工商银行'),
(2, '中国农业银行'),
(3, '中国建设银行'),
(4, '中国银行'),
(5, '招商银行');

-- Regions (IDs contiguous from 1).
INSERT INTO wan_Address (AddressID, AddressName) VALUES
(1, '北京'),
(2, '上海'),
(3, '天津'),
(4, '重庆'),
(5, '广东'),
(6, '江苏'),
(7, '浙江'),
(8, '河南');

-- Online payment gateways: 1 = the bank gateway (Receive.aspx), 2 = the other one (Alipay.aspx).
INSERT INTO wan_OnlinePay (OnlinePayID, OnlineName, OnlineIntro, OnlineAccount, OnlineKey, IsDefault) VALUES
(1, '网银在线', '1000000', 'bank-merchant@example.com', 'bank-test-key-0000', 1),
(2, '支付宝', '2088000000000000', 'alipay-seller@example.com', 'alipay-test-key-0000', 1);

-- Payment methods shown to customers (IsDisabled 1 = shown).
INSERT INTO wan_PayMent (PayMentID, PayMentName, PayMentDetail, Url, IsDefault, IsDisabled) VALUES
(1, '中国工商银行', '户名：示例游戏代练有限公司 账号：6222 0000 0000 0001', '', 1, 1),
(2, '中国建设银行', '户名：示例游戏代练有限公司 账号：6227 0000 0000 0002', '', 0, 1),
(3, '中国农业银行', '户名：示例游戏代练有限公司 账号：6228 0000 0000 0003', '', 0, 1);

-- Customer service.
INSERT INTO wan_Custom (CustomID, RealName, CustomQQ) VALUES
(1, '客服小王', '10002'),
(2, '客服小李', '10003');

-- Join articles.
INSERT INTO wan_Join (JoinID, JoinTitle, JoinBody, Name) VALUES
(1, '加盟说明', '欢迎各代练工作室加盟本站，注册并通过审核后即可接单。', 'admin'),
(2, '加盟流程', '第一步注册账号，第二步填写工作室资料，第三步等待审核。', 'admin');
