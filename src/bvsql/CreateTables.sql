-- The store's tables (MariaDB). Batches are separated by lines holding only GO.
CREATE TABLE IF NOT EXISTS bvc_EventLog (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  EventTime DATETIME NOT NULL,
  Source VARCHAR(255) NOT NULL DEFAULT '',
  Message LONGTEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Orders and carts. ShippingTotal is the shipping charge before ShippingDiscountsTotal is taken off it;
-- OrderDiscountsTotal is taken off the lines' total; GrandTotal is what the customer pays.
CREATE TABLE IF NOT EXISTS bvc_Order (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  OrderNumber VARCHAR(50) NOT NULL DEFAULT '',
  UserID INT NOT NULL DEFAULT 0,
  UserName VARCHAR(255) NOT NULL DEFAULT '',
  IsPlaced INT NOT NULL DEFAULT 0,
  OrderDate DATETIME NULL,
  LastUpdated DATETIME NOT NULL,
  Status INT NOT NULL DEFAULT 0,
  PaymentStatus INT NOT NULL DEFAULT 0,
  ShippingStatus INT NOT NULL DEFAULT 0,
  OnHold INT NOT NULL DEFAULT 0,
  DownloadKey VARCHAR(100) NOT NULL DEFAULT '',
  Instructions TEXT NULL,
  GrandTotal DECIMAL(18,4) NOT NULL DEFAULT 0,
  CreditCardNumber VARCHAR(255) NOT NULL DEFAULT '',
  ShipStreetLine1 VARCHAR(255) NOT NULL DEFAULT '',
  ShipStreetLine2 VARCHAR(255) NOT NULL DEFAULT '',
  ShipCity VARCHAR(255) NOT NULL DEFAULT '',
  ShipStateName VARCHAR(255) NOT NULL DEFAULT '',
  ShipStateCode INT NOT NULL DEFAULT 0,
  ShipPostalCode VARCHAR(50) NOT NULL DEFAULT '',
  ShipCountryName VARCHAR(255) NOT NULL DEFAULT '',
  ShipCountryCode VARCHAR(50) NOT NULL DEFAULT '',
  ShipFirstName VARCHAR(255) NOT NULL DEFAULT '',
  ShipMiddleInitial VARCHAR(10) NOT NULL DEFAULT '',
  ShipLastName VARCHAR(255) NOT NULL DEFAULT '',
  ShipCompanyName VARCHAR(255) NOT NULL DEFAULT '',
  ShipPhoneNumber VARCHAR(50) NOT NULL DEFAULT '',
  ShipFaxNumber VARCHAR(50) NOT NULL DEFAULT '',
  ShipWebSiteURL VARCHAR(1024) NOT NULL DEFAULT '',
  BillFirstName VARCHAR(255) NOT NULL DEFAULT '',
  BillMiddleInitial VARCHAR(10) NOT NULL DEFAULT '',
  BillLastName VARCHAR(255) NOT NULL DEFAULT '',
  BillCompanyName VARCHAR(255) NOT NULL DEFAULT '',
  BillStreetLine1 VARCHAR(255) NOT NULL DEFAULT '',
  BillStreetLine2 VARCHAR(255) NOT NULL DEFAULT '',
  BillCity VARCHAR(255) NOT NULL DEFAULT '',
  BillStateName VARCHAR(255) NOT NULL DEFAULT '',
  BillStateCode INT NOT NULL DEFAULT 0,
  BillPostalCode VARCHAR(50) NOT NULL DEFAULT '',
  BillCountryName VARCHAR(255) NOT NULL DEFAULT '',
  BillCountryCode VARCHAR(50) NOT NULL DEFAULT '',
  BillPhoneNumber VARCHAR(50) NOT NULL DEFAULT '',
  BillFaxNumber VARCHAR(50) NOT NULL DEFAULT '',
  BillWebSiteURL VARCHAR(1024) NOT NULL DEFAULT '',
  ShippingMethodID INT NOT NULL DEFAULT 0,
  ShippingMethodName VARCHAR(255) NOT NULL DEFAULT '',
  ShippingTotal DECIMAL(18,4) NOT NULL DEFAULT 0,
  HandlingFee DECIMAL(18,4) NOT NULL DEFAULT 0,
  OrderDiscountsTotal DECIMAL(18,4) NOT NULL DEFAULT 0,
  ShippingDiscountsTotal DECIMAL(18,4) NOT NULL DEFAULT 0,
  TaxTotal DECIMAL(18,4) NOT NULL DEFAULT 0,
  AffiliateID INT NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- A line of an order or cart. BasePrice is the unit price charged (OrderItem.AdjustedSitePrice);
-- ExtraInformation holds the line's name and value pairs as XML.
CREATE TABLE IF NOT EXISTS bvc_LineItem (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  OrderID INT NOT NULL,
  ProductID VARCHAR(36) NOT NULL DEFAULT '',
  Quantity INT NOT NULL DEFAULT 1,
  BasePrice DECIMAL(18,4) NOT NULL DEFAULT 0,
  DisplayName VARCHAR(255) NOT NULL DEFAULT '',
  DisplayDescription TEXT NULL,
  InventoryKey VARCHAR(255) NOT NULL DEFAULT '',
  OriginalBasePrice DECIMAL(18,4) NOT NULL DEFAULT 0,
  SitePrice DECIMAL(18,4) NOT NULL DEFAULT 0,
  SiteCost DECIMAL(18,4) NOT NULL DEFAULT 0,
  LineTotal DECIMAL(18,4) NOT NULL DEFAULT 0,
  LineTaxTotal DECIMAL(18,4) NOT NULL DEFAULT 0,
  ShippingCost DECIMAL(18,4) NOT NULL DEFAULT 0,
  Weight DECIMAL(18,4) NOT NULL DEFAULT 0,
  Length DECIMAL(18,4) NOT NULL DEFAULT 0,
  Width DECIMAL(18,4) NOT NULL DEFAULT 0,
  Height DECIMAL(18,4) NOT NULL DEFAULT 0,
  ShipSeparately INT NOT NULL DEFAULT 0,
  NonShipping INT NOT NULL DEFAULT 0,
  DropShipMode INT NOT NULL DEFAULT 0,
  DropShipAddressID INT NOT NULL DEFAULT 0,
  TaxClass INT NOT NULL DEFAULT 0,
  TaxExempt INT NOT NULL DEFAULT 0,
  MinimumQty INT NOT NULL DEFAULT 0,
  ImageURL VARCHAR(1024) NOT NULL DEFAULT '',
  GiftWrap INT NOT NULL DEFAULT 0,
  GiftWrapMessage TEXT NULL,
  GiftWrapAllowed INT NOT NULL DEFAULT 0,
  ExtraInformation TEXT NULL,
  QtyShipped INT NOT NULL DEFAULT 0,
  PackageID INT NOT NULL DEFAULT 0,
  QtyReturned INT NOT NULL DEFAULT 0,
  StatusCode INT NOT NULL DEFAULT 0,
  StatusName VARCHAR(50) NOT NULL DEFAULT '',
  KEY IX_LineItem_Order (OrderID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_WishList (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  UserID INT NOT NULL,
  ProductID VARCHAR(36) NOT NULL,
  UNIQUE KEY UX_WishList (UserID, ProductID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_AffiliateReferral (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  AffiliateID INT NOT NULL,
  TimeOfReferral DATETIME NOT NULL,
  ReferrerURL VARCHAR(2000) NOT NULL DEFAULT '',
  KEY IX_AffiliateReferral (AffiliateID, TimeOfReferral)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_WebAppSetting (
    SettingName VARCHAR(100) NOT NULL PRIMARY KEY,
    SettingValue LONGTEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Content and catalog tables of the store's home page frame (MariaDB). Batches end with GO.
CREATE TABLE IF NOT EXISTS bvc_SiteTerm (
  SiteTerm VARCHAR(100) NOT NULL PRIMARY KEY,
  SiteTermValue TEXT NOT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_CustomPage (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(255) NOT NULL DEFAULT '',
  Content LONGTEXT NULL,
  MenuName VARCHAR(255) NOT NULL DEFAULT '',
  ShowInBottomMenu INT NOT NULL DEFAULT 1
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Policy texts by kind (PolicyType: values of Content.PolicyTypes), in sections shown by SortOrder.
CREATE TABLE IF NOT EXISTS bvc_Policy (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  PolicyType INT NOT NULL,
  Name VARCHAR(255) NOT NULL DEFAULT '',
  Description LONGTEXT NOT NULL,
  SortOrder INT NOT NULL DEFAULT 0,
  KEY IX_Policy_Type (PolicyType, SortOrder)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_HomepageBlock (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ColumnNumber INT NOT NULL DEFAULT 1,
  BlockType INT NOT NULL DEFAULT 0,
  BlockContent LONGTEXT NULL,
  SortOrder INT NOT NULL DEFAULT 0,
  KEY IX_HomepageBlock_Column (ColumnNumber, SortOrder)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_HomepageBlockItem (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  BlockID INT NOT NULL,
  ItemContent LONGTEXT NULL,
  SortOrder INT NOT NULL DEFAULT 0,
  KEY IX_HomepageBlockItem_Block (BlockID, SortOrder)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_Category (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ParentID INT NOT NULL DEFAULT 0,
  Name VARCHAR(255) NOT NULL DEFAULT '',
  Description LONGTEXT NULL,
  MetaTitle VARCHAR(512) NOT NULL DEFAULT '',
  MetaKeywords VARCHAR(1024) NOT NULL DEFAULT '',
  MetaDescription VARCHAR(1024) NOT NULL DEFAULT '',
  ImageURL VARCHAR(512) NOT NULL DEFAULT '',
  BannerImageURL VARCHAR(512) NOT NULL DEFAULT '',
  MenuOffImageURL VARCHAR(512) NOT NULL DEFAULT '',
  MenuOnImageURL VARCHAR(512) NOT NULL DEFAULT '',
  SourceType INT NOT NULL DEFAULT 0,
  DisplayType INT NOT NULL DEFAULT 0,
  PriceRangeLow DECIMAL(18,4) NOT NULL DEFAULT 0,
  PriceRangeHigh DECIMAL(18,4) NOT NULL DEFAULT 0,
  ManufacturerID INT NOT NULL DEFAULT 0,
  VendorID INT NOT NULL DEFAULT 0,
  TypeID INT NOT NULL DEFAULT 0,
  GridColumns INT NOT NULL DEFAULT 3,
  GridRows INT NOT NULL DEFAULT 3,
  ListSize INT NOT NULL DEFAULT 10,
  DetailListSize INT NOT NULL DEFAULT 5,
  LatestProductCount INT NOT NULL DEFAULT 10,
  ShowDescription INT NOT NULL DEFAULT 1,
  ShowTitle INT NOT NULL DEFAULT 1,
  CustomPageOn INT NOT NULL DEFAULT 0,
  CustomPageURL VARCHAR(512) NOT NULL DEFAULT '',
  CustomPageNewWindow INT NOT NULL DEFAULT 0,
  ShowInTopMenu INT NOT NULL DEFAULT 1,
  Hidden INT NOT NULL DEFAULT 0,
  SortOrder INT NOT NULL DEFAULT 0,
  KEY IX_Category_Parent (ParentID, SortOrder)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_Product (
  ID VARCHAR(36) NOT NULL PRIMARY KEY,
  SKU VARCHAR(100) NOT NULL DEFAULT '',
  ProductName VARCHAR(255) NOT NULL DEFAULT '',
  ShortDescription TEXT NULL,
  LongDescription LONGTEXT NULL,
  ListPrice DECIMAL(18,4) NOT NULL DEFAULT 0,
  SitePrice DECIMAL(18,4) NOT NULL DEFAULT 0,
  SiteCost DECIMAL(18,4) NOT NULL DEFAULT 0,
  ImageFileSmall VARCHAR(512) NOT NULL DEFAULT '',
  ImageFileMedium VARCHAR(512) NOT NULL DEFAULT '',
  MetaTitle VARCHAR(512) NOT NULL DEFAULT '',
  MetaKeywords VARCHAR(1024) NOT NULL DEFAULT '',
  MetaDescription VARCHAR(1024) NOT NULL DEFAULT '',
  Status INT NOT NULL DEFAULT 1,
  ProductTypeID INT NOT NULL DEFAULT 0,
  ManufacturerID INT NOT NULL DEFAULT 0,
  VendorID INT NOT NULL DEFAULT 0,
  TaxExempt INT NOT NULL DEFAULT 0,
  TaxClass INT NOT NULL DEFAULT 0,
  ShippingWeight DECIMAL(18,4) NOT NULL DEFAULT 0,
  ShippingLength DECIMAL(18,4) NOT NULL DEFAULT 0,
  ShippingWidth DECIMAL(18,4) NOT NULL DEFAULT 0,
  ShippingHeight DECIMAL(18,4) NOT NULL DEFAULT 0,
  NonShipping INT NOT NULL DEFAULT 0,
  ShipSeparately INT NOT NULL DEFAULT 0,
  ExtraShipFee DECIMAL(18,4) NOT NULL DEFAULT 0,
  DropShipMode INT NOT NULL DEFAULT 0,
  GiftWrapAllowed INT NOT NULL DEFAULT 1,
  MinimumQty INT NOT NULL DEFAULT 0,
  VariantDisplay INT NOT NULL DEFAULT 0,
  InventoryStatus INT NOT NULL DEFAULT 0,
  InventoryNotAvailableStatus INT NOT NULL DEFAULT 0,
  InventoryAvailableQty INT NOT NULL DEFAULT 0,
  InventoryLowStockNotice INT NOT NULL DEFAULT 0,
  InventoryNotAvailableMessage TEXT NULL,
  CreationDate DATETIME NULL,
  UseVolumePricing INT NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_MailingList (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(255) NOT NULL DEFAULT '',
  Private INT NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_MailingListMember (
  ListID INT NOT NULL,
  EmailAddress VARCHAR(255) NOT NULL,
  PRIMARY KEY (ListID, EmailAddress)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Membership and security: users, roles, role members, role permissions, web service tokens.
CREATE TABLE IF NOT EXISTS bvc_User (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  UserName VARCHAR(255) NOT NULL,
  Email VARCHAR(255) NOT NULL DEFAULT '',
  FirstName VARCHAR(255) NOT NULL DEFAULT '',
  LastName VARCHAR(255) NOT NULL DEFAULT '',
  Password VARCHAR(100) NOT NULL DEFAULT '',
  Salt VARCHAR(50) NOT NULL DEFAULT '',
  TaxExempt INT NOT NULL DEFAULT 0,
  PricingLevel INT NOT NULL DEFAULT 0,
  CreationDate DATETIME NOT NULL,
  LastLoginDate DATETIME NULL,
  UNIQUE KEY UX_User_UserName (UserName),
  KEY IX_User_Email (Email)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_Role (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  RoleName VARCHAR(100) NOT NULL,
  UNIQUE KEY UX_Role_RoleName (RoleName)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_UserRole (
  UserID INT NOT NULL,
  RoleID INT NOT NULL,
  PRIMARY KEY (UserID, RoleID),
  KEY IX_UserRole_Role (RoleID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_RolePermission (
  RoleID INT NOT NULL,
  PermissionID INT NOT NULL,
  PRIMARY KEY (RoleID, PermissionID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_AuthenticationToken (
  TokenID VARCHAR(36) NOT NULL PRIMARY KEY,
  UserID INT NOT NULL,
  Expires DATETIME NOT NULL,
  KEY IX_AuthenticationToken_User (UserID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Product reviews: a shopper's review of a product; Approved 0 waits for moderation.
CREATE TABLE IF NOT EXISTS bvc_ProductReview (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ProductID VARCHAR(36) NOT NULL DEFAULT '',
  UserID INT NOT NULL DEFAULT 0,
  ReviewDate DATETIME NOT NULL,
  Rating INT NOT NULL DEFAULT 0,
  Karma INT NOT NULL DEFAULT 0,
  Description LONGTEXT NULL,
  Approved INT NOT NULL DEFAULT 0,
  KEY IX_ProductReview_Product (ProductID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_ProductInventory (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ProductID VARCHAR(36) NOT NULL DEFAULT '',
  InventoryKey VARCHAR(255) NOT NULL DEFAULT '',
  Qty INT NOT NULL DEFAULT 0,
  SKU VARCHAR(100) NOT NULL DEFAULT '',
  UNIQUE KEY IX_ProductInventory_Key (ProductID, InventoryKey)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_ProductImage (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ProductID VARCHAR(36) NOT NULL DEFAULT '',
  FileName VARCHAR(512) NOT NULL DEFAULT '',
  Caption VARCHAR(512) NOT NULL DEFAULT '',
  SortOrder INT NOT NULL DEFAULT 0,
  KEY IX_ProductImage_Product (ProductID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_ProductVolumeDiscount (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ProductID VARCHAR(36) NOT NULL DEFAULT '',
  Qty INT NOT NULL DEFAULT 0,
  Price DECIMAL(18,4) NOT NULL DEFAULT 0,
  KEY IX_ProductVolumeDiscount_Product (ProductID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_ProductRelatedItem (
  ProductID VARCHAR(36) NOT NULL,
  RelatedProductID VARCHAR(36) NOT NULL,
  PRIMARY KEY (ProductID, RelatedProductID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_ProductFile (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ProductID VARCHAR(36) NOT NULL DEFAULT '',
  FileName VARCHAR(255) NOT NULL DEFAULT '',
  Title VARCHAR(255) NOT NULL DEFAULT '',
  AvailableMinutes INT NOT NULL DEFAULT 0,
  MaxDownloads INT NOT NULL DEFAULT 0,
  KEY IX_ProductFile_Product (ProductID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_ProductFileDownload (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  DownloadKey VARCHAR(100) NOT NULL DEFAULT '',
  FileID INT NOT NULL DEFAULT 0,
  DateCreated DATETIME NOT NULL,
  DownloadCount INT NOT NULL DEFAULT 0,
  LastDownload DATETIME NULL,
  UNIQUE KEY IX_ProductFileDownload_Key (DownloadKey, FileID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_ProductXCategory (
  ProductID VARCHAR(36) NOT NULL,
  CategoryID INT NOT NULL,
  SortOrder INT NOT NULL DEFAULT 0,
  PRIMARY KEY (ProductID, CategoryID),
  KEY IX_ProductXCategory_Category (CategoryID, SortOrder)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_ProductType (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ProductTypeName VARCHAR(255) NOT NULL DEFAULT ''
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_ProductProperty (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  PropertyName VARCHAR(255) NOT NULL DEFAULT '',
  DisplayName VARCHAR(255) NOT NULL DEFAULT '',
  DisplayOnSite INT NOT NULL DEFAULT 1,
  TypeCode INT NOT NULL DEFAULT 1,
  DefaultValue TEXT NULL,
  CultureCode VARCHAR(20) NOT NULL DEFAULT 'en-US'
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_ProductPropertyChoice (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  PropertyID INT NOT NULL DEFAULT 0,
  ChoiceName VARCHAR(255) NOT NULL DEFAULT '',
  SortOrder INT NOT NULL DEFAULT 0,
  KEY IX_ProductPropertyChoice_Property (PropertyID, SortOrder)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_ProductTypeXProductProperty (
  ProductTypeID INT NOT NULL,
  PropertyID INT NOT NULL,
  SortOrder INT NOT NULL DEFAULT 0,
  PRIMARY KEY (ProductTypeID, PropertyID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_ProductPropertyValue (
  ProductID VARCHAR(36) NOT NULL,
  PropertyID INT NOT NULL,
  PropertyValue TEXT NULL,
  PRIMARY KEY (ProductID, PropertyID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_ProductChoice (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  IsShared INT NOT NULL DEFAULT 0,
  PropertyName VARCHAR(255) NOT NULL DEFAULT '',
  DisplayName VARCHAR(255) NOT NULL DEFAULT '',
  TypeCode INT NOT NULL DEFAULT 1,
  TextRows INT NOT NULL DEFAULT 1,
  TextColumns INT NOT NULL DEFAULT 20,
  TextWrap INT NOT NULL DEFAULT 1,
  Html LONGTEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_ProductXChoice (
  ProductID VARCHAR(36) NOT NULL,
  ChoiceID INT NOT NULL,
  SortOrder INT NOT NULL DEFAULT 0,
  PRIMARY KEY (ProductID, ChoiceID),
  KEY IX_ProductXChoice_Choice (ChoiceID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_ProductChoiceItem (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ChoiceID INT NOT NULL DEFAULT 0,
  DisplayText VARCHAR(512) NOT NULL DEFAULT '',
  DisplayValue VARCHAR(512) NOT NULL DEFAULT '',
  PriceAdjustment DECIMAL(18,4) NOT NULL DEFAULT 0,
  CostAdjustment DECIMAL(18,4) NOT NULL DEFAULT 0,
  WeightAdjustment DECIMAL(18,4) NOT NULL DEFAULT 0,
  ShippingCostAdjustment DECIMAL(18,4) NOT NULL DEFAULT 0,
  ImageURL VARCHAR(512) NOT NULL DEFAULT '',
  Selected INT NOT NULL DEFAULT 0,
  NullItem INT NOT NULL DEFAULT 0,
  SortOrder INT NOT NULL DEFAULT 0,
  KEY IX_ProductChoiceItem_Choice (ChoiceID, SortOrder)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_Vendor (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  DisplayName VARCHAR(255) NOT NULL DEFAULT '',
  EmailAddress VARCHAR(255) NOT NULL DEFAULT ''
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_Manufacturer (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  DisplayName VARCHAR(255) NOT NULL DEFAULT '',
  EmailAddress VARCHAR(255) NOT NULL DEFAULT ''
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_TaxClass (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  DisplayName VARCHAR(255) NOT NULL DEFAULT ''
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Sales (SaleType: 0 store-wide, 1 products, 2 categories; DiscountType: values of
-- Discounting.SaleDiscountType), and the products and categories they cover.
CREATE TABLE IF NOT EXISTS bvc_Sale (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  SaleType INT NOT NULL DEFAULT 0,
  DiscountType INT NOT NULL DEFAULT 1,
  Amount DECIMAL(18,4) NOT NULL DEFAULT 0,
  AllowSaleBelowCost INT NOT NULL DEFAULT 0,
  StartDate DATETIME NOT NULL,
  EndDate DATETIME NOT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_SaleXProduct (
  SaleID INT NOT NULL,
  ProductID VARCHAR(36) NOT NULL,
  PRIMARY KEY (SaleID, ProductID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_SaleXCategory (
  SaleID INT NOT NULL,
  CategoryID INT NOT NULL,
  PRIMARY KEY (SaleID, CategoryID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- The ten pricing levels that users' PricingLevel (1 to 10) names; PricingType as DiscountType.
CREATE TABLE IF NOT EXISTS bvc_PricingLevel (
  ID INT NOT NULL PRIMARY KEY,
  PricingType INT NOT NULL DEFAULT 1,
  Amount DECIMAL(18,4) NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Fraud screening lists: blocked IP addresses, domain names and email addresses.
CREATE TABLE IF NOT EXISTS bvc_FraudIPAddress (
  IPAddress VARCHAR(100) NOT NULL PRIMARY KEY
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_FraudDomainName (
  DomainName VARCHAR(255) NOT NULL PRIMARY KEY
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_FraudEmailAddress (
  EmailAddress VARCHAR(255) NOT NULL PRIMARY KEY
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Card types the store may accept (Code: the Interfaces.CreditCardType value; Active 1 accepted).
CREATE TABLE IF NOT EXISTS bvc_PaymentCard (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(100) NOT NULL DEFAULT '',
  Code INT NOT NULL DEFAULT 0,
  Active INT NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Settings of plug-ins (such as the card processor), one value per ComponentID and name.
CREATE TABLE IF NOT EXISTS bvc_ComponentSetting (
  ComponentID VARCHAR(100) NOT NULL,
  SettingName VARCHAR(100) NOT NULL,
  SettingValue TEXT NOT NULL,
  PRIMARY KEY (ComponentID, SettingName)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Countries, keyed by culture code (en-US); ISOCode the two-letter ISO 3166 code.
CREATE TABLE IF NOT EXISTS bvc_Country (
  Code VARCHAR(20) NOT NULL PRIMARY KEY,
  DisplayName VARCHAR(255) NOT NULL DEFAULT '',
  ISOCode VARCHAR(2) NOT NULL DEFAULT '',
  Active INT NOT NULL DEFAULT 1
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- States, provinces and other regions of a country; addresses hold the ID as StateCode.
CREATE TABLE IF NOT EXISTS bvc_Region (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(255) NOT NULL DEFAULT '',
  Abbreviation VARCHAR(50) NOT NULL DEFAULT '',
  CountryCode VARCHAR(20) NOT NULL DEFAULT '',
  KEY IX_Region_CountryCode (CountryCode)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Tax rates in percent (7.25) by country, region (0: all) and postal code ('': all), for one
-- tax class (0: all taxable items).
CREATE TABLE IF NOT EXISTS bvc_Tax (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  CountryCode VARCHAR(20) NOT NULL DEFAULT '',
  RegionID INT NOT NULL DEFAULT 0,
  PostalCode VARCHAR(50) NOT NULL DEFAULT '',
  TaxClass INT NOT NULL DEFAULT 0,
  Rate DECIMAL(18,4) NOT NULL DEFAULT 0
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Shipping methods. Type is a Shipping.ShippingMethodType2 value (1 fixed price, 2 by order
-- total, 3 by weight, 4 by item count, 5 by item count multiplied, carriers from 100);
-- AdjustmentType 1 amount, 2 percent of the rate.
CREATE TABLE IF NOT EXISTS bvc_ShippingMethod (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(255) NOT NULL DEFAULT '',
  Type INT NOT NULL DEFAULT 0,
  Adjustment DECIMAL(18,4) NOT NULL DEFAULT 0,
  AdjustmentType INT NOT NULL DEFAULT 1
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- A shipping method's levels: above Total (weight, order total or item count) charge Charge.
CREATE TABLE IF NOT EXISTS bvc_ShippingMethodLevel (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ShippingMethodID INT NOT NULL,
  Total DOUBLE NOT NULL DEFAULT 0,
  Charge DECIMAL(18,4) NOT NULL DEFAULT 0,
  KEY IX_ShippingMethodLevel_Method (ShippingMethodID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Countries and regions a shipping method does not serve.
CREATE TABLE IF NOT EXISTS bvc_ShippingMethodCountryRestriction (
  ShippingMethodID INT NOT NULL,
  CountryCode VARCHAR(20) NOT NULL,
  PRIMARY KEY (ShippingMethodID, CountryCode)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_ShippingMethodRegionRestriction (
  ShippingMethodID INT NOT NULL,
  RegionID INT NOT NULL,
  PRIMARY KEY (ShippingMethodID, RegionID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Affiliates; the address is kept in the same row.
CREATE TABLE IF NOT EXISTS bvc_Affiliate (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  DisplayName VARCHAR(255) NOT NULL DEFAULT '',
  CommissionAmount DECIMAL(18,4) NOT NULL DEFAULT 0,
  CommissionType INT NOT NULL DEFAULT 0,
  ReferralDays INT NOT NULL DEFAULT 0,
  TaxID VARCHAR(100) NOT NULL DEFAULT '',
  DriversLicenseNumber VARCHAR(100) NOT NULL DEFAULT '',
  WebSiteURL VARCHAR(1024) NOT NULL DEFAULT '',
  StyleSheet VARCHAR(255) NOT NULL DEFAULT '',
  FirstName VARCHAR(255) NOT NULL DEFAULT '',
  MiddleInitial VARCHAR(10) NOT NULL DEFAULT '',
  LastName VARCHAR(255) NOT NULL DEFAULT '',
  CompanyName VARCHAR(255) NOT NULL DEFAULT '',
  StreetLine1 VARCHAR(255) NOT NULL DEFAULT '',
  StreetLine2 VARCHAR(255) NOT NULL DEFAULT '',
  City VARCHAR(255) NOT NULL DEFAULT '',
  StateName VARCHAR(255) NOT NULL DEFAULT '',
  StateCode INT NOT NULL DEFAULT 0,
  PostalCode VARCHAR(50) NOT NULL DEFAULT '',
  CountryName VARCHAR(255) NOT NULL DEFAULT '',
  CountryCode VARCHAR(50) NOT NULL DEFAULT '',
  PhoneNumber VARCHAR(50) NOT NULL DEFAULT '',
  FaxNumber VARCHAR(50) NOT NULL DEFAULT ''
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Gift certificates: CertificateID is the code the shopper enters; OrderID the order that bought it.
CREATE TABLE IF NOT EXISTS bvc_GiftCertificate (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  CertificateID VARCHAR(50) NOT NULL,
  OrderID INT NOT NULL DEFAULT 0,
  Amount DECIMAL(18,4) NOT NULL DEFAULT 0,
  AmountUsed DECIMAL(18,4) NOT NULL DEFAULT 0,
  UNIQUE KEY UX_GiftCertificate (CertificateID),
  KEY IX_GiftCertificate_Order (OrderID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Payment records of orders: at checkout the method the customer chose (PaymentType 1) and the
-- gift certificates applied; PaymentMethod and PaymentType are Interfaces.PaymentMethod and
-- Interfaces.PaymentRecordType values.
CREATE TABLE IF NOT EXISTS bvc_OrderPayment (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  OrderID INT NOT NULL,
  Amount DECIMAL(18,4) NOT NULL DEFAULT 0,
  AuditDate DATETIME NOT NULL,
  PaymentMethod INT NOT NULL DEFAULT 0,
  PaymentType INT NOT NULL DEFAULT 1,
  CreditCardNumber VARCHAR(255) NOT NULL DEFAULT '',
  CreditCardType INT NOT NULL DEFAULT 0,
  CreditCardExpMonth INT NOT NULL DEFAULT 0,
  CreditCardExpYear INT NOT NULL DEFAULT 0,
  CreditCardHolder VARCHAR(255) NOT NULL DEFAULT '',
  GiftCertificateNumber VARCHAR(50) NOT NULL DEFAULT '',
  PurchaseOrderNumber VARCHAR(255) NOT NULL DEFAULT '',
  CheckNumber VARCHAR(255) NOT NULL DEFAULT '',
  AuthorizationOnly INT NOT NULL DEFAULT 0,
  TransactionReferenceNumber VARCHAR(255) NOT NULL DEFAULT '',
  TransactionResponseCode VARCHAR(255) NOT NULL DEFAULT '',
  Note LONGTEXT NULL,
  KEY IX_OrderPayment_Order (OrderID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Users' address books, in each user's order (SortOrder).
CREATE TABLE IF NOT EXISTS bvc_UserAddress (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  UserID INT NOT NULL,
  SortOrder INT NOT NULL DEFAULT 0,
  FirstName VARCHAR(255) NOT NULL DEFAULT '',
  MiddleInitial VARCHAR(10) NOT NULL DEFAULT '',
  LastName VARCHAR(255) NOT NULL DEFAULT '',
  CompanyName VARCHAR(255) NOT NULL DEFAULT '',
  StreetLine1 VARCHAR(255) NOT NULL DEFAULT '',
  StreetLine2 VARCHAR(255) NOT NULL DEFAULT '',
  City VARCHAR(255) NOT NULL DEFAULT '',
  StateName VARCHAR(255) NOT NULL DEFAULT '',
  StateCode INT NOT NULL DEFAULT 0,
  PostalCode VARCHAR(50) NOT NULL DEFAULT '',
  CountryName VARCHAR(255) NOT NULL DEFAULT '',
  CountryCode VARCHAR(50) NOT NULL DEFAULT '',
  PhoneNumber VARCHAR(50) NOT NULL DEFAULT '',
  FaxNumber VARCHAR(50) NOT NULL DEFAULT '',
  WebSiteURL VARCHAR(1024) NOT NULL DEFAULT '',
  KEY IX_UserAddress_User (UserID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Coupon codes put on orders (upper-case), in the order they were added.
CREATE TABLE IF NOT EXISTS bvc_OrderCoupon (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  OrderID INT NOT NULL,
  CouponCode VARCHAR(50) NOT NULL DEFAULT '',
  KEY IX_OrderCoupon_Order (OrderID),
  KEY IX_OrderCoupon_Code (CouponCode)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Discounts: ApplyTo 1 order, 2 selected products (bvc_DiscountXProduct), 3 shipping (ShipMethodID, 0 all);
-- AmountType 1 amount, 2 percent.
CREATE TABLE IF NOT EXISTS bvc_Discount (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ApplyTo INT NOT NULL DEFAULT 1,
  AmountType INT NOT NULL DEFAULT 1,
  Amount DECIMAL(18,4) NOT NULL DEFAULT 0,
  StartDate DATETIME NOT NULL,
  EndDate DATETIME NOT NULL,
  QualifyQty INT NOT NULL DEFAULT 0,
  QualifyTotal DECIMAL(18,4) NOT NULL DEFAULT 0,
  RequiresCoupon INT NOT NULL DEFAULT 0,
  CouponCode VARCHAR(50) NOT NULL DEFAULT '',
  MaxUsesPerCustomer INT NOT NULL DEFAULT 0,
  ExclusiveOffer INT NOT NULL DEFAULT 0,
  ShipMethodID INT NOT NULL DEFAULT 0,
  KEY IX_Discount_CouponCode (CouponCode)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
CREATE TABLE IF NOT EXISTS bvc_DiscountXProduct (
  DiscountID INT NOT NULL,
  ProductID VARCHAR(36) NOT NULL,
  PRIMARY KEY (DiscountID, ProductID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- The store's notes on orders (admin order details), oldest first.
CREATE TABLE IF NOT EXISTS bvc_OrderNote (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  OrderID INT NOT NULL,
  AuditDate DATETIME NOT NULL,
  Note TEXT NULL,
  KEY IX_OrderNote_Order (OrderID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
-- Packages of orders (ShippingServices.Packages); an order with none here ships in one package made
-- from it. The address is the package's destination; ShippingServiceCode the shipping method's ID
-- as text; ShippingType a Shipping.ShippingMethodType2 value; ShipDate NULL until shipped. Lines
-- name their package in bvc_LineItem.PackageID.
CREATE TABLE IF NOT EXISTS bvc_OrderPackage (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  OrderID INT NOT NULL,
  FirstName VARCHAR(255) NOT NULL DEFAULT '',
  MiddleInitial VARCHAR(10) NOT NULL DEFAULT '',
  LastName VARCHAR(255) NOT NULL DEFAULT '',
  CompanyName VARCHAR(255) NOT NULL DEFAULT '',
  StreetLine1 VARCHAR(255) NOT NULL DEFAULT '',
  StreetLine2 VARCHAR(255) NOT NULL DEFAULT '',
  City VARCHAR(255) NOT NULL DEFAULT '',
  StateName VARCHAR(255) NOT NULL DEFAULT '',
  StateCode INT NOT NULL DEFAULT 0,
  PostalCode VARCHAR(50) NOT NULL DEFAULT '',
  CountryName VARCHAR(255) NOT NULL DEFAULT '',
  CountryCode VARCHAR(50) NOT NULL DEFAULT '',
  PhoneNumber VARCHAR(50) NOT NULL DEFAULT '',
  FaxNumber VARCHAR(50) NOT NULL DEFAULT '',
  WebSiteURL VARCHAR(1024) NOT NULL DEFAULT '',
  ShippingMethodName VARCHAR(255) NOT NULL DEFAULT '',
  ShippingServiceCode VARCHAR(50) NOT NULL DEFAULT '',
  ShippingCost DECIMAL(18,4) NOT NULL DEFAULT 0,
  ShippingType INT NOT NULL DEFAULT 0,
  TrackingNumber VARCHAR(255) NOT NULL DEFAULT '',
  ShipDate DATETIME NULL,
  Weight DECIMAL(18,4) NOT NULL DEFAULT 0,
  Length DECIMAL(18,4) NOT NULL DEFAULT 0,
  Width DECIMAL(18,4) NOT NULL DEFAULT 0,
  Height DECIMAL(18,4) NOT NULL DEFAULT 0,
  KEY IX_OrderPackage_Order (OrderID)
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4
GO
