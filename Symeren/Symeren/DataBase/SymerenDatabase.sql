-- Schema of SymerenDatabase.mdb as the program reads and writes it, in SQL that SQLite runs
-- (the OleDb stand-in opens the .mdb as an SQLite file). Column types keep their Access names
-- (LONG, YESNO, MEMO, TEXT(n), DATETIME, MONEY) so rows read back as Integer, Boolean, String,
-- Date and Decimal; an AutoNumber column is SQLite's integer key. It holds the columns that the
-- program's 2021 version-ups add (OrderByReport.isPrime.., Environment.DeliveryClickPost..), and
-- the Parameters rows that mark those version-ups done. Built by App.vbproj (target
-- MakeSymerenDatabase) into the output folder when SymerenDatabase.mdb is not there.

CREATE TABLE goods (
  GoodsId INTEGER PRIMARY KEY AUTOINCREMENT,
  Title TEXT(255),
  SKU TEXT(100),
  ExhibitDate DATETIME,
  PurchasePrice LONG DEFAULT 0,
  CurrentPrice LONG DEFAULT 0,
  ExhibitPrice LONG DEFAULT 0,
  ExhibitRanking LONG DEFAULT 0,
  CurrentRanking LONG DEFAULT 0,
  [Item-condition] LONG DEFAULT 0,
  [Item-note] MEMO,
  [Product-id] TEXT(50),
  [Will-Ship-Internationally] LONG DEFAULT 0,
  CustomerId LONG DEFAULT 0,
  [Product-id-type] LONG DEFAULT 0,
  PurchaseDay DATETIME,
  OrderMailSendDay DATETIME,
  ExhibitId TEXT(50),
  SalesPrice LONG DEFAULT 0,
  NotPriceChange YESNO DEFAULT 0,
  PriceUpDate DATETIME,
  Quantity LONG,
  LowPrice LONG,
  HighPrice LONG,
  Media TEXT(10),
  Yobi MEMO
);
CREATE INDEX goods_SKU ON goods (SKU);

CREATE TABLE customer (
  CustomerId INTEGER PRIMARY KEY AUTOINCREMENT,
  CustomerName TEXT(255),
  MailAddress TEXT(255),
  PostNo TEXT(20),
  Pref TEXT(50),
  City TEXT(255),
  Address1 TEXT(255),
  Address2 TEXT(255),
  Address3 TEXT(255),
  Country TEXT(50)
);

CREATE TABLE OrderByReport (
  OrderID CHAR(50),
  Status CHAR(50),
  OrderReceptDate DATETIME,
  CustomerName CHAR(50),
  ReceiverName CHAR(50),
  EMail CHAR(200),
  Address1 CHAR(200),
  Address2 CHAR(200),
  Address3 CHAR(200),
  City CHAR(200),
  Pref CHAR(20),
  Post CHAR(20),
  Country CHAR(10),
  Comment CHAR(200),
  UPC CHAR(50),
  OrderGoodsList MEMO,
  CustomerID INTEGER,
  isDeliverySheetPrint YESNO DEFAULT 0,
  isShippingLavelPrint YESNO DEFAULT 0,
  isOrderMailSend YESNO DEFAULT 0,
  isShippingMailSend YESNO DEFAULT 0,
  OrderMail MEMO,
  ShippingMail MEMO,
  OrderMailTitle CHAR(200),
  ShippingMailTitle CHAR(200),
  ShippmentNo CHAR(20),
  ShippmentCompany TEXT(50),
  isPrime YESNO DEFAULT 0,
  isExpedited YESNO DEFAULT 0,
  isCOD YESNO DEFAULT 0,
  isSchedule YESNO DEFAULT 0,
  needsTrackingNo YESNO DEFAULT 0,
  isSuspended YESNO DEFAULT 0,
  PRIMARY KEY (OrderID)
);

CREATE TABLE ReserveAnOrder (
  OrderID CHAR(50),
  Status CHAR(50),
  OrderReceptDate DATETIME,
  CustomerName CHAR(50),
  ReceiverName CHAR(50),
  EMail CHAR(200),
  Address1 CHAR(200),
  Address2 CHAR(200),
  Address3 CHAR(200),
  City CHAR(200),
  Pref CHAR(20),
  Post CHAR(20),
  Country CHAR(10),
  Comment CHAR(200),
  UPC CHAR(50),
  OrderGoodsList MEMO,
  CustomerID INTEGER,
  isDeliverySheetPrint BIT DEFAULT 0,
  isShippingLavelPrint BIT DEFAULT 0,
  isOrderMailSend BIT DEFAULT 0,
  isShippingMailSend BIT DEFAULT 0,
  OrderMail MEMO,
  ShippingMail MEMO,
  OrderMailTitle CHAR(200),
  ShippingMailTitle CHAR(200),
  ShippmentNo CHAR(20),
  ShippmentCompany CHAR(20),
  PRIMARY KEY (OrderID)
);

CREATE TABLE Environment (
  MailAccount TEXT(255), MailPassWd TEXT(255), MailAddress TEXT(255), SMTPServer TEXT(255), POPServer TEXT(255),
  MailCheckFlg01 YESNO DEFAULT 0, MailCheckInterval LONG DEFAULT 0,
  MailCheckFlg02 YESNO DEFAULT 0, MailCheckTime02 DATETIME,
  MailCheckFlg03 YESNO DEFAULT 0, MailCheckTime03 DATETIME,
  MailCheckFlg04 YESNO DEFAULT 0, MailCheckTime04 DATETIME,
  MailSigneture MEMO, OrderConfirmNewGreeting MEMO, OrderConfirmRepGreeting MEMO,
  DeliveryGreeting MEMO, DeliveryYamato MEMO, DeliverySagawa MEMO, DeliverySashi MEMO,
  DeliveryYupack MEMO, DeliveryExpress500 MEMO, DeliveryOther MEMO,
  DeliveryMailDefault LONG DEFAULT 1, JudgeNoStock LONG DEFAULT 0,
  CPUnderPriceFlg YESNO DEFAULT 0, CPUnderPrice LONG DEFAULT 0,
  CPSecandPriceChkFlg YESNO DEFAULT 0, CPSecandPriceChk LONG DEFAULT 0,
  CPIgnoreSellerFlg YESNO DEFAULT 0,
  CPIgnoreSeller1 TEXT(255), CPIgnoreSeller2 TEXT(255), CPIgnoreSeller3 TEXT(255), CPIgnoreSeller4 TEXT(255), CPIgnoreSeller5 TEXT(255),
  CPIgnoreBeginneFlg YESNO DEFAULT 0, CPThisYearExcept YESNO DEFAULT 0,
  CPOnlyOnePrice DOUBLE DEFAULT 0, CPOnlyOnePricePeriod LONG DEFAULT 0,
  StoreJudge01 DOUBLE DEFAULT 0, StoreJudge02 DOUBLE DEFAULT 0, StoreJudge03 DOUBLE DEFAULT 0, StoreJudge04 DOUBLE DEFAULT 0, StoreJudge05 DOUBLE DEFAULT 0,
  StoreJudge06 DOUBLE DEFAULT 0, StoreJudge07 DOUBLE DEFAULT 0, StoreJudge08 DOUBLE DEFAULT 0, StoreJudge09 DOUBLE DEFAULT 0, StoreJudge10 DOUBLE DEFAULT 0,
  CPCompRanking3 LONG DEFAULT 0, CPCondition3 LONG DEFAULT 0, CPCompRanking4 LONG DEFAULT 0, CPCondition4 LONG DEFAULT 0,
  CPConditionMatch4 LONG DEFAULT 0, CPUnconditionalPeriod LONG DEFAULT 0,
  OSMargePrint YESNO DEFAULT 0, OSLabelPrintFlg YESNO DEFAULT 0, OSLabelPrintSheet LONG DEFAULT 100,
  OSMultiOrder YESNO DEFAULT 0, OSTranDetail YESNO DEFAULT 0, OSGreeting MEMO, OSSheetSigneture MEMO,
  OCommentFlg YESNO DEFAULT 0, OComment MEMO, OSKUFlg YESNO DEFAULT 0, OSKUPrefix TEXT(50),
  OOverSeaFlg YESNO DEFAULT 0, OOverSeaSelect LONG DEFAULT 11, OCondition LONG DEFAULT 3, OLowPrice LONG DEFAULT 0,
  OOverSeaPriceFlg YESNO DEFAULT 0, OOverSeaPrice LONG DEFAULT 0,
  OMobileMailSend YESNO DEFAULT 0, OMobileMeilAddress1 TEXT(255), OMobileMeilAddress2 TEXT(255),
  OOrderProcAutoFlg YESNO DEFAULT 0, OOrderProcState LONG DEFAULT 1, OAMPUserID TEXT(255), OAMPPassWd TEXT(255),
  AllLowPrice YESNO DEFAULT 0, LimitRateFlg YESNO DEFAULT 0, LimitRate LONG DEFAULT 0,
  DeliveryClickPost MEMO, DeliveryYuPacket MEMO, DeliveryOther2 MEMO, DeliveryOther3 MEMO
);
-- Its one row: no mail account, no automatic checks (interval at the program's minimum, 30).
-- Columns that a window shows in a fixed list start at the window's own default (the designer's
-- choice, the first item, or what its 0-branch names): carrier 1, label sheet 100 (ゆうメール),
-- condition 3, overseas 11, order flow 1, SKU prefix １．YYYYMMDD.
INSERT INTO Environment (MailAccount, MailPassWd, MailAddress, SMTPServer, POPServer, MailCheckInterval,
  MailCheckTime02, MailCheckTime03, MailCheckTime04, MailSigneture, OrderConfirmNewGreeting, OrderConfirmRepGreeting,
  DeliveryGreeting, DeliveryYamato, DeliverySagawa, DeliverySashi, DeliveryYupack, DeliveryExpress500, DeliveryOther,
  CPIgnoreSeller1, CPIgnoreSeller2, CPIgnoreSeller3, CPIgnoreSeller4, CPIgnoreSeller5, OSGreeting, OSSheetSigneture,
  OComment, OSKUPrefix, OMobileMeilAddress1, OMobileMeilAddress2, OAMPUserID, OAMPPassWd,
  DeliveryClickPost, DeliveryYuPacket, DeliveryOther2, DeliveryOther3)
VALUES ('', '', '', '', '', 30,
  '1899-12-30 00:00:00', '1899-12-30 00:00:00', '1899-12-30 00:00:00', '', '', '',
  '', '', '', '', '', '', '',
  '', '', '', '', '', '', '',
  '', '１．YYYYMMDD', '', '', '', '',
  '', '', '', '');

CREATE TABLE [Parameters] (
  [Key] TEXT(255),
  [Value] MEMO,
  [A] MEMO,
  [B] MEMO,
  [C] MEMO
);
CREATE INDEX Parameters_Key ON [Parameters] ([Key]);
-- The columns of the 2021-03-29 and 2021-04-12 version-ups are in the tables above.
INSERT INTO [Parameters] ([Key], [Value], [A], [B], [C]) VALUES ('isSuspendedAdded', '', 'True', '', '');
INSERT INTO [Parameters] ([Key], [Value], [A], [B], [C]) VALUES ('isDeliveryCompanyAdded', '', 'True', '', '');

CREATE TABLE exemanage (
  ExecID LONG,
  ExecTime DATETIME
);

CREATE TABLE GoodsInfo (
  ProductId TEXT(50),
  Title TEXT(255),
  ExhibitPrice LONG,
  SKU TEXT(100),
  [Item-condition] LONG,
  Coment MEMO,
  PurchasePrice LONG,
  Quantity LONG,
  AbroadShipping LONG,
  CurrentPrice LONG,
  ExhibitRanking LONG,
  ExhibitQuantity LONG,
  ExhibitDate DATETIME,
  ProductIdType LONG,
  NotPriceChange YESNO DEFAULT 0,
  PriceUpDate DATETIME,
  HighPrice LONG,
  LowPrice LONG,
  Yobi MEMO,
  Media TEXT(10)
);

CREATE TABLE TempSKU (
  PCID TEXT(50),
  SKU TEXT(100),
  Hash LONG
);

CREATE TABLE trace (
  sttime DATETIME,
  version TEXT(50),
  sellerID TEXT(50),
  userID TEXT(50),
  passwordID TEXT(50),
  mname TEXT(255),
  act TEXT(255),
  status MEMO,
  operation LONG,
  acttime LONG
);
