-- The store's stored procedures (MariaDB). Batches are separated by lines holding only GO.
DROP PROCEDURE IF EXISTS bvc_WishList_i
GO
CREATE PROCEDURE bvc_WishList_i(IN p_UserID INT, IN p_ProductID VARCHAR(36))
BEGIN
  INSERT IGNORE INTO bvc_WishList (UserID, ProductID) VALUES (p_UserID, p_ProductID);
END
GO
