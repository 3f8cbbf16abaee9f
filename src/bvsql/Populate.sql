-- What a new store needs. Batches are separated by lines holding only GO.
INSERT IGNORE INTO bvc_WebAppSetting (SettingName, SettingValue) VALUES
('AdminOrderReceiptFrom', ''),
('AdminOrderReceiptInHtml', '1'),
('AdminOrderReceiptSubject', 'New Order Received'),
('AffiliateCommission', '0'),
('AffiliateCommissionType', '0'),
('AffiliateConflictResolution', '0'),
('AffiliateQueryStringName', 'affid'),
('AffiliateReferralDays', '30'),
('AffiliateSignupAllowed', '0'),
('AllowAffiliateThemes', '0'),
('AllowFreeOrders', '0'),
('AllowMultipleShippingAddresses', '0'),
('AmazonAssociateID', ''),
('AutoEmailStatusChanges', '0'),
('BillAddressRequireCompany', '0'),
('BillAddressRequireFax', '0'),
('BillAddressRequireFirstName', '1'),
('BillAddressRequireLastName', '1'),
('BillAddressRequirePhone', '0'),
('BillAddressRequireWebSiteURL', '0');
GO
INSERT IGNORE INTO bvc_WebAppSetting (SettingName, SettingValue) VALUES
('BillAddressShowCompany', '1'),
('BillAddressShowFax', '0'),
('BillAddressShowMiddleInitial', '1'),
('BillAddressShowPhone', '1'),
('BillAddressShowWebSiteUrl', '0'),
('CCProcessorID', ''),
('ChargeAtCheckout', '0'),
('ChargeTaxOnShipping', '0'),
('CheckoutShowSpecialInstructions', '1'),
('CleanUpCartDays', '30'),
('CleanUpCCDays', '90'),
('CleanUpIntervalDays', '7'),
('CleanUpLastRun', '2000-01-01 00:00:00'),
('ContactEmail', ''),
('Copyright', 'My Store'),
('DefaultOrderManagerDateRange', '0'),
('DisableInventory', '0'),
('DisableStrictInventory', '0'),
('EmailDropShipperOnAuthorization', '0'),
('EmailMerchantAddress', '');
GO
INSERT IGNORE INTO bvc_WebAppSetting (SettingName, SettingValue) VALUES
('EmailMerchantFlag', '0'),
('FedExAccountNumber', ''),
('FedExAlwaysUseResidential', '0'),
('FedExCustomerNumber', ''),
('FedExDropOffType', ''),
('FedExMeterNumber', ''),
('FedExServiceURL', 'https://gateway.fedex.com/GatewayDC'),
('ForgotPasswordMailFrom', ''),
('ForgotPasswordMailInHtml', '0'),
('ForgotPasswordMailSubject', 'Your Password'),
('GiftCertificatesAllowed', '0'),
('GiftCertificatesMaximum', '500'),
('GiftCertificatesMinimum', '5'),
('GiftWrapEnabled', '0'),
('HandlingFee', '0'),
('HandlingFeeType', '0'),
('ImagesMediumHeight', '220'),
('ImagesMediumWidth', '220'),
('ImagesSmallHeight', '110'),
('ImagesSmallWidth', '110');
GO
INSERT IGNORE INTO bvc_WebAppSetting (SettingName, SettingValue) VALUES
('ImagesTinyHeight', '50'),
('ImagesTinyWidth', '50'),
('InventoryLowEmail', ''),
('InventoryLowHours', '24'),
('InventoryLowLastRun', '2000-01-01 00:00:00'),
('LastOrderNumber', '1000'),
('MainMenuShowCategories', '1'),
('MenuMaxTabs', '8'),
('MergeCartItems', '1'),
('MetaDescription', 'Welcome to our online store.'),
('MetaKeywords', 'store, shop, online shopping'),
('NewProductBadgeAllowed', '0'),
('NewProductBadgeDays', '30'),
('OrderLimitAmount', '0'),
('OrderLimitQuantity', '0'),
('OrderManagerHideCustomerName', '0'),
('OrderMinimumAmount', '0'),
('OrderMinimumQuantity', '0'),
('OrderNumberStepHigh', '1'),
('OrderNumberStepLow', '1');
GO
INSERT IGNORE INTO bvc_WebAppSetting (SettingName, SettingValue) VALUES
('OrderUpdateFrom', ''),
('OrderUpdateInHTML', '1'),
('OrderUpdateSubject', 'Your Order Has Been Updated'),
('PagerLast', '&lt; Previous'),
('PagerNext', 'Next &gt;'),
('PagerPrefix', 'Page: '),
('PagerShowNextLast', '1'),
('PagerSpacer', ' '),
('PagerSuffix', ''),
('PaymentDescriptionCheck', 'Check or Money Order by Mail'),
('PaymentDescriptionEmail', 'Pay by Email'),
('PaymentDescriptionFax', 'Pay by Fax'),
('PaymentDescriptionPayPal', 'PayPal'),
('PaymentDescriptionPurchaseOrder', 'Purchase Order'),
('PaymentDescriptionTelephone', 'Pay by Telephone'),
('PaymentEnabledCheck', '0'),
('PaymentEnabledCreditCard', '1'),
('PaymentEnabledEmail', '0'),
('PaymentEnabledFax', '0'),
('PaymentEnabledPayPal', '0');
GO
INSERT IGNORE INTO bvc_WebAppSetting (SettingName, SettingValue) VALUES
('PaymentEnabledPurchaseOrder', '0'),
('PaymentEnabledTelephone', '0'),
('PaymentInstructionsCheck', 'Please mail your check or money order to the store address. Your order ships when payment is received.'),
('PaymentInstructionsCreditCard', 'Your card is charged when your order is processed.'),
('PaymentInstructionsEmail', 'We will contact you by email to arrange payment.'),
('PaymentInstructionsFax', 'Please fax your payment details to the store.'),
('PaymentInstructionsPayPal', 'You will be sent to PayPal to complete your payment.'),
('PaymentInstructionsPurchaseOrder', 'Please enter your purchase order number.'),
('PaymentInstructionsTelephone', 'We will call you to take your payment details.'),
('PayPalCurrencyCode', 'USD'),
('PayPalItemDescription', 'Order from My Store'),
('PayPalUsername', ''),
('PoweredByAffiliateID', ''),
('RequireCvv', '1'),
('RequireTermsAgreement', '0'),
('ReturnFormAllowed', '1'),
('ReturnFormEmail', ''),
('SearchResultsColumns', '3'),
('SearchResultsDisplayStyle', '0'),
('SearchResultsRows', '5');
GO
INSERT IGNORE INTO bvc_WebAppSetting (SettingName, SettingValue) VALUES
('ShipAddressRequireCompany', '0'),
('ShipAddressRequireFax', '0'),
('ShipAddressRequireFirstName', '1'),
('ShipAddressRequireLastName', '1'),
('ShipAddressRequirePhone', '0'),
('ShipAddressRequireWebSiteURL', '0'),
('ShipAddressShowCompany', '1'),
('ShipAddressShowFax', '0'),
('ShipAddressShowMiddleInitial', '1'),
('ShipAddressShowPhone', '1'),
('ShipAddressShowWebSiteURL', '0'),
('ShippingNoAvailableMethodsMessage', 'No shipping methods are available for this address. Please contact us to arrange shipping.'),
('ShippingRealTimeProvider', '0'),
('ShippingUpsAccountNumber', ''),
('ShippingUpsDefaultAccountNumber', ''),
('ShippingUpsDefaultPackaging', '0'),
('ShippingUpsDefaultPaymentMethod', '0'),
('ShippingUpsDefaultService', '0'),
('ShippingUpsLicense', ''),
('ShippingUpsPassword', '');
GO
INSERT IGNORE INTO bvc_WebAppSetting (SettingName, SettingValue) VALUES
('ShippingUpsServer', ''),
('ShippingUpsUsername', ''),
('ShippingUSPostalPassword', ''),
('ShippingUSPostalServer', ''),
('ShippingUSPostalUsername', ''),
('ShipUrlFedEx', ''),
('ShipUrlUps', ''),
('ShipUrlUsps', ''),
('ShowHomeLinkInCategoryTree', '1'),
('ShowImagesInCart', '1'),
('ShowMiniCartTotals', '1'),
('ShowPoweredBy', '0'),
('ShowSubCategoriesWithProducts', '1'),
('SiteCultureCode', 'en-US'),
('SiteName', 'My Store'),
('SiteSecureRoot', 'http://127.0.0.1:8080/'),
('SiteStandardRoot', 'http://127.0.0.1:8080/'),
('StoreClosed', '0'),
('StoreClosedDescription', 'The store is closed for maintenance. Please come back soon.'),
('UpsRatesPackageType', '0');
GO
INSERT IGNORE INTO bvc_WebAppSetting (SettingName, SettingValue) VALUES
('UpsRatesPickupType', '0'),
('UpsRatesResidential', '0'),
('UserCookieName', 'StoreUser'),
('UseSsl', '0'),
('UseSslForAdmin', '0'),
('WebFarmUseApplicationSettingsServices', '0'),
('WishListShowOnCart', '1'),
('ContactAddressFirstName', ''),
('ContactAddressMiddleInitial', ''),
('ContactAddressLastName', ''),
('ContactAddressCompanyName', 'My Store'),
('ContactAddressStreetLine1', ''),
('ContactAddressStreetLine2', ''),
('ContactAddressCity', ''),
('ContactAddressStateName', ''),
('ContactAddressStateCode', ''),
('ContactAddressPostalCode', ''),
('ContactAddressCountryName', ''),
('ContactAddressCountryCode', ''),
('ContactAddressPhoneNumber', '');
GO
INSERT IGNORE INTO bvc_WebAppSetting (SettingName, SettingValue) VALUES
('ContactAddressFaxNumber', ''),
('ContactAddressWebSiteURL', '');
-- Seed rows for the store's wording and a first home page block. Batches end with GO.
INSERT IGNORE INTO bvc_SiteTerm (SiteTerm, SiteTermValue) VALUES
('AffiliateTermsAndConditions', 'Affiliate Terms and Conditions'),
('Categories', 'Categories'),
('ConfirmPassword', 'Confirm Password'),
('CustomerService', 'Customer Service'),
('EmptyCart', 'Your shopping cart is empty.'),
('ForgotPassword', 'Forgot Password'),
('Home', 'Home'),
('ItemFound', 'Item Found'),
('ItemsFound', 'Items Found'),
('ListPrice', 'List Price'),
('Login', 'Login'),
('Logout', 'Logout'),
('MakeAnyChangesAbove', 'Make any changes above, then click Update.'),
('MyAccount', 'My Account'),
('NewPassword', 'New Password'),
('Password', 'Password'),
('PrivacyPolicy', 'Privacy Policy'),
('Product', 'Product'),
('Products', 'Products'),
('RelatedItems', 'Related Items'),
('ReturnPolicy', 'Return Policy'),
('SKU', 'SKU'),
('Search', 'Search'),
('ShippingPolicy', 'Shipping Policy'),
('ShoppingCart', 'Shopping Cart'),
('SitePrice', 'Our Price'),
('TermsAndConditions', 'Terms and Conditions'),
('Username', 'Username'),
('ViewAll', 'View All'),
('ViewByPages', 'View By Pages'),
('WishList', 'Wish List')
GO
INSERT IGNORE INTO bvc_HomepageBlock (ID, ColumnNumber, BlockType, BlockContent, SortOrder) VALUES (1, 1, 2, '', 1)
GO
INSERT IGNORE INTO bvc_HomepageBlockItem (ID, BlockID, ItemContent, SortOrder) VALUES (1, 1, '<h2>Welcome to our store</h2><p>Browse our categories to find what you are looking for.</p>', 1)
GO
-- Membership and security seed: the default administrator admin@store.example, password
-- "password" (stored as MD5 of password & salt, see TorriTra.Encryption.MD5Encryption), the role
-- Administrators holding every RolePermission value (1 to 193), and the administrator in it.
INSERT IGNORE INTO bvc_User (ID, UserName, Email, FirstName, LastName, Password, Salt, TaxExempt, PricingLevel, CreationDate)
VALUES (1, 'admin@store.example', 'admin@store.example', 'Store', 'Administrator', '7bae66073d07eb4e2f9b842a5dec888b', '6f1c2a9e4b7d4e0a8c3b5d7f9a1e2c4b', 0, 0, NOW())
GO
INSERT IGNORE INTO bvc_Role (ID, RoleName) VALUES (1, 'Administrators')
GO
INSERT IGNORE INTO bvc_UserRole (UserID, RoleID) VALUES (1, 1)
GO
INSERT IGNORE INTO bvc_RolePermission (RoleID, PermissionID) VALUES
(1,1), (1,2), (1,3), (1,4), (1,5), (1,6), (1,7), (1,8), (1,9), (1,10), (1,11), (1,12), (1,13), (1,14), (1,15), (1,16),
(1,17), (1,18), (1,19), (1,20), (1,21), (1,22), (1,23), (1,24), (1,25), (1,26), (1,27), (1,28), (1,29), (1,30), (1,31), (1,32),
(1,33), (1,34), (1,35), (1,36), (1,37), (1,38), (1,39), (1,40), (1,41), (1,42), (1,43), (1,44), (1,45), (1,46), (1,47), (1,48),
(1,49), (1,50), (1,51), (1,52), (1,53), (1,54), (1,55), (1,56), (1,57), (1,58), (1,59), (1,60), (1,61), (1,62), (1,63), (1,64),
(1,65), (1,66), (1,67), (1,68), (1,69), (1,70), (1,71), (1,72), (1,73), (1,74), (1,75), (1,76), (1,77), (1,78), (1,79), (1,80),
(1,81), (1,82), (1,83), (1,84), (1,85), (1,86), (1,87), (1,88), (1,89), (1,90), (1,91), (1,92), (1,93), (1,94), (1,95), (1,96),
(1,97), (1,98), (1,99), (1,100), (1,101), (1,102), (1,103), (1,104), (1,105), (1,106), (1,107), (1,108), (1,109), (1,110), (1,111), (1,112),
(1,113), (1,114), (1,115), (1,116), (1,117), (1,118), (1,119), (1,120), (1,121), (1,122), (1,123), (1,124), (1,125), (1,126), (1,127), (1,128),
(1,129), (1,130), (1,131), (1,132), (1,133), (1,134), (1,135), (1,136), (1,137), (1,138), (1,139), (1,140), (1,141), (1,142), (1,143), (1,144),
(1,145), (1,146), (1,147), (1,148), (1,149), (1,150), (1,151), (1,152), (1,153), (1,154), (1,155), (1,156), (1,157), (1,158), (1,159), (1,160),
(1,161), (1,162), (1,163), (1,164), (1,165), (1,166), (1,167), (1,168), (1,169), (1,170), (1,171), (1,172), (1,173), (1,174), (1,175), (1,176),
(1,177), (1,178), (1,179), (1,180), (1,181), (1,182), (1,183), (1,184), (1,185), (1,186), (1,187), (1,188), (1,189), (1,190), (1,191), (1,192),
(1,193)
GO
-- The product type that new products take by default.
INSERT IGNORE INTO bvc_ProductType (ID, ProductTypeName) VALUES (1, 'Generic Product')
GO
-- Default policy texts (PolicyType: 1 privacy, 2 terms and conditions, 3 shipping, 4 returns,
-- 5 affiliate program).
INSERT IGNORE INTO bvc_Policy (ID, PolicyType, Name, Description, SortOrder) VALUES
(1, 1, 'Information We Collect', '<p>We collect the name, addresses, e-mail address and telephone number that you give us when you create an account or place an order, and use them to process your orders and to contact you about them.</p>', 1),
(2, 1, 'Sharing Your Information', '<p>We do not sell or rent your personal information. We share it only with the carriers and payment processors needed to complete your order.</p>', 2),
(3, 2, 'Terms and Conditions', '<p>By placing an order you agree to pay the prices shown at checkout, including shipping and any taxes. Orders are subject to acceptance and to product availability.</p>', 1),
(4, 3, 'Shipping Policy', '<p>Orders are usually shipped within two business days. Shipping charges are shown at checkout.</p>', 1),
(5, 4, 'Return Policy', '<p>Items may be returned within 30 days of delivery in their original condition. Please use the return form to request a return.</p>', 1),
(6, 5, 'Affiliate Program', '<p>Earn a commission on the orders of the shoppers you send to our store. Sign up to receive your own link to the store.</p>', 1)
GO
-- The ten pricing levels, none taking anything off until staff set them (1: percent off the
-- site price).
INSERT IGNORE INTO bvc_PricingLevel (ID, PricingType, Amount) VALUES
(1, 1, 0), (2, 1, 0), (3, 1, 0), (4, 1, 0), (5, 1, 0), (6, 1, 0), (7, 1, 0), (8, 1, 0), (9, 1, 0), (10, 1, 0)
GO
