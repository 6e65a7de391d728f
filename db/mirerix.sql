-- The site's database for MariaDB: tables, seed rows and the procedures that the code calls.
SET NAMES utf8mb4;

CREATE TABLE SH_bigClass (
  bigClassId INT AUTO_INCREMENT PRIMARY KEY,
  bigClassName VARCHAR(50) NOT NULL
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE SH_smallClass (
  smallClassId INT AUTO_INCREMENT PRIMARY KEY,
  smallClassName VARCHAR(100) NOT NULL,
  bigClassId INT NOT NULL
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE SH_users (
  userId INT AUTO_INCREMENT PRIMARY KEY,
  userName VARCHAR(100) NOT NULL UNIQUE,
  userPsw VARCHAR(100) NOT NULL,
  userEmail VARCHAR(100),
  userQq VARCHAR(100)
) DEFAULT CHARSET=utf8mb4;

-- Buy requests (tradeStyle 求购) and sale offers (tradeStyle 出售).
CREATE TABLE SH_product (
  ProductId INT AUTO_INCREMENT PRIMARY KEY,
  productName VARCHAR(100) NOT NULL,
  photo VARCHAR(100),
  bigClassId INT,
  smallClassId INT,
  tradeStyle VARCHAR(50),
  unitPrice DOUBLE,
  tradeNum INT,
  oldRank VARCHAR(50),
  linkAdress VARCHAR(100),
  remark VARCHAR(500),
  linkMan VARCHAR(50),
  email VARCHAR(100),
  provinceName VARCHAR(50),
  cityName VARCHAR(50),
  linkPhone VARCHAR(100),
  qicQ VARCHAR(100),
  thisCity VARCHAR(10),
  userId INT,
  withinDate INT,
  tradeMode VARCHAR(50),
  publishDate DATETIME DEFAULT CURRENT_TIMESTAMP
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE SH_friendLink (
  friendLinkId INT AUTO_INCREMENT PRIMARY KEY,
  friendLinkName VARCHAR(50),
  friendWebSite VARCHAR(100),
  webDescription VARCHAR(500)
) DEFAULT CHARSET=utf8mb4;

CREATE TABLE SH_tradeGuide (
  infoGuideId INT AUTO_INCREMENT PRIMARY KEY,
  title VARCHAR(100),
  authorName VARCHAR(50),
  quoteSite VARCHAR(100),
  content TEXT,
  userId INT,
  publishDate DATETIME DEFAULT CURRENT_TIMESTAMP
) DEFAULT CHARSET=utf8mb4;

INSERT INTO SH_bigClass (bigClassName) VALUES ('电脑数码'), ('家用电器'), ('图书音像');
INSERT INTO SH_smallClass (smallClassName, bigClassId) VALUES ('笔记本', 1), ('手机', 1), ('冰箱', 2), ('教材', 3);

-- Parameters keep the names that the code sends; columns are qualified where a name is shared.
DELIMITER //

CREATE PROCEDURE SH_selectInfoBigClasses()
BEGIN
  SELECT bigClassId, bigClassName FROM SH_bigClass ORDER BY bigClassId;
END //

CREATE PROCEDURE SH_selectProductDetail(pageindex INT, pagesize INT, docount BOOLEAN, productName VARCHAR(100), bigClassId INT)
BEGIN
  DECLARE skipped INT DEFAULT (pageindex - 1) * pagesize;
  IF docount THEN
    SELECT COUNT(*) FROM SH_product p
    WHERE p.bigClassId = bigClassId AND p.productName LIKE CONCAT('%', IFNULL(productName, ''), '%');
  ELSE
    SELECT p.ProductId, p.productName, p.unitPrice, p.tradeStyle, p.provinceName, p.cityName, p.linkMan, p.linkPhone, p.publishDate
    FROM SH_product p
    WHERE p.bigClassId = bigClassId AND p.productName LIKE CONCAT('%', IFNULL(productName, ''), '%')
    ORDER BY p.ProductId LIMIT skipped, pagesize;
  END IF;
END //

CREATE PROCEDURE SH_RegisterUsers(userName VARCHAR(100), userPsw VARCHAR(100), userEmail VARCHAR(100), userQq VARCHAR(100))
BEGIN
  INSERT INTO SH_users (userName, userPsw, userEmail, userQq)
  SELECT userName, userPsw, userEmail, userQq FROM DUAL
  WHERE NOT EXISTS (SELECT 1 FROM SH_users u WHERE u.userName = userName);
END //

CREATE PROCEDURE SH_loginUser(userName VARCHAR(100), userPsw VARCHAR(100))
BEGIN
  SELECT u.userId FROM SH_users u WHERE u.userName = userName AND u.userPsw = userPsw;
END //

-- A function, so that its value is the call's return status: 0 when the password was changed.
CREATE FUNCTION Sp_ChangeUserAccount(UserName VARCHAR(100), OldPassWord VARCHAR(100), NewPassWord VARCHAR(100)) RETURNS INT
BEGIN
  UPDATE SH_users u SET u.userPsw = NewPassWord WHERE u.userName = UserName AND u.userPsw = OldPassWord;
  RETURN IF(ROW_COUNT() > 0, 0, 1);
END //

CREATE PROCEDURE SH_AddProductSmallClass(bigClassId INT, smallClassName VARCHAR(100))
BEGIN
  INSERT INTO SH_smallClass (smallClassName, bigClassId) VALUES (smallClassName, bigClassId);
END //

CREATE PROCEDURE SH_UpdateProductSmallClass(smallClassId INT, smallClassName VARCHAR(100))
BEGIN
  UPDATE SH_smallClass s SET s.smallClassName = smallClassName WHERE s.smallClassId = smallClassId;
END //

CREATE PROCEDURE SH_deleteProductSmallClass(smallClassId INT)
BEGIN
  DELETE FROM SH_smallClass WHERE SH_smallClass.smallClassId = smallClassId;
END //

CREATE PROCEDURE SH_selectBigAndSmallClass()
BEGIN
  SELECT b.bigClassName, s.smallClassId, s.smallClassName
  FROM SH_smallClass s JOIN SH_bigClass b ON b.bigClassId = s.bigClassId ORDER BY s.smallClassId;
END //

CREATE PROCEDURE SH_slecetSmallClassIdbyName(SmallClassName VARCHAR(100), BigClassId INT)
BEGIN
  SELECT s.smallClassId FROM SH_smallClass s WHERE s.smallClassName = SmallClassName AND s.bigClassId = BigClassId;
END //

CREATE PROCEDURE SH_addFriendLink(friendLinkName VARCHAR(50), friendWebSite VARCHAR(100), webDescription VARCHAR(500))
BEGIN
  INSERT INTO SH_friendLink (friendLinkName, friendWebSite, webDescription) VALUES (friendLinkName, friendWebSite, webDescription);
END //

CREATE PROCEDURE SH_selectFriendLink()
BEGIN
  SELECT friendLinkId, friendLinkName, friendWebSite, webDescription FROM SH_friendLink ORDER BY friendLinkId;
END //

CREATE PROCEDURE SH_addTradeGuideInfo(title VARCHAR(100), authorName VARCHAR(50), quoteSite VARCHAR(100), content TEXT, userId INT)
BEGIN
  INSERT INTO SH_tradeGuide (title, authorName, quoteSite, content, userId) VALUES (title, authorName, quoteSite, content, userId);
END //

CREATE PROCEDURE SH_selectGuideInfo()
BEGIN
  SELECT infoGuideId, title, authorName, quoteSite, content, userId, publishDate FROM SH_tradeGuide ORDER BY infoGuideId;
END //

CREATE PROCEDURE SH_AddBuyInfo(productName VARCHAR(100), photo VARCHAR(100), bigClassId INT, smallClassId INT, tradeStyle VARCHAR(50),
  unitPrice DOUBLE, tradeNum INT, oldRank VARCHAR(50), linkAdress VARCHAR(100), remark VARCHAR(500), linkMan VARCHAR(50), email VARCHAR(100),
  provinceName VARCHAR(50), cityName VARCHAR(50), linkPhone VARCHAR(100), qicQ VARCHAR(100), thisCity VARCHAR(10), userId INT, withinDate INT, tradeMode VARCHAR(50))
BEGIN
  INSERT INTO SH_product (productName, photo, bigClassId, smallClassId, tradeStyle, unitPrice, tradeNum, oldRank, linkAdress, remark, linkMan, email,
    provinceName, cityName, linkPhone, qicQ, thisCity, userId, withinDate, tradeMode)
  VALUES (productName, photo, bigClassId, smallClassId, tradeStyle, unitPrice, tradeNum, oldRank, linkAdress, remark, linkMan, email,
    provinceName, cityName, linkPhone, qicQ, thisCity, userId, withinDate, tradeMode);
END //

-- A sale offer is stored as a buy request is; tradeStyle tells them apart.
CREATE PROCEDURE SH_AddGoodsInfo(productName VARCHAR(100), photo VARCHAR(100), bigClassId INT, smallClassId INT, tradeStyle VARCHAR(50),
  unitPrice DOUBLE, tradeNum INT, oldRank VARCHAR(50), linkAdress VARCHAR(100), remark VARCHAR(500), linkMan VARCHAR(50), email VARCHAR(100),
  provinceName VARCHAR(50), cityName VARCHAR(50), linkPhone VARCHAR(100), qicQ VARCHAR(100), thisCity VARCHAR(10), userId INT, withinDate INT, tradeMode VARCHAR(50))
BEGIN
  CALL SH_AddBuyInfo(productName, photo, bigClassId, smallClassId, tradeStyle, unitPrice, tradeNum, oldRank, linkAdress, remark, linkMan, email,
    provinceName, cityName, linkPhone, qicQ, thisCity, userId, withinDate, tradeMode);
END //

CREATE PROCEDURE SH_selectBuyInfo2(tradeStyle VARCHAR(50))
BEGIN
  SELECT p.ProductId, p.productName, p.unitPrice, p.tradeNum, p.oldRank, p.linkMan, p.linkPhone, p.cityName, p.publishDate, p.tradeStyle, p.tradeMode, p.photo
  FROM SH_product p WHERE p.tradeStyle = tradeStyle ORDER BY p.ProductId;
END //

CREATE PROCEDURE SH_AddProductBigClass(bigClassName VARCHAR(50))
BEGIN
  INSERT INTO SH_bigClass (bigClassName) VALUES (bigClassName);
  SELECT LAST_INSERT_ID();
END //

CREATE PROCEDURE SH_updateFriendLink(friendLinkId INT, friendLinkName VARCHAR(50), friendWebSite VARCHAR(100), webDescription VARCHAR(500))
BEGIN
  UPDATE SH_friendLink f SET f.friendLinkName = friendLinkName, f.friendWebSite = friendWebSite, f.webDescription = webDescription
  WHERE f.friendLinkId = friendLinkId;
END //

CREATE PROCEDURE SH_deleteProductInfo(ProductId INT)
BEGIN
  DELETE FROM SH_product WHERE SH_product.ProductId = ProductId;
END //

DELIMITER ;
