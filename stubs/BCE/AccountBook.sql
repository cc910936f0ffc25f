-- Stand-in for the accounting program's book: the schema of its own tables that the gateway
-- (src/) and the SDK stand-in (stubs/BCE) read or write, with only the columns they use, and a
-- small sample book. The real book lives in SQL Server; this one is SQLite.
-- Make a book with:  sqlite3 book.db < AccountBook.sql
-- Declared types are SQL Server type names: the database stand-in maps them to .NET types
-- (nvarchar -> String, int -> Integer, bit -> Boolean, datetime -> Date, decimal/money -> Decimal,
-- image -> Byte()). Dates are stored as text 'yyyy-MM-dd HH:mm:ss'. Flags that the gateway's SQL
-- compares with a character ('T'/'F', 'S'/'P') are nvarchar(1).
-- The gateway's own tables and views (Z_..., Zv_...) are not here: it creates them at start.

-- ---------------------------------------------------------------- company, users, settings
CREATE TABLE Profile (
  CompanyName nvarchar(100), RegisterNo nvarchar(30), TaxRegisterNo nvarchar(30),
  Address1 nvarchar(40), Address2 nvarchar(40), Address3 nvarchar(40), Address4 nvarchar(40),
  Phone1 nvarchar(25), Fax1 nvarchar(25), Logo image);

CREATE TABLE Users (UserID nvarchar(50) PRIMARY KEY, UserName nvarchar(100), Password nvarchar(50), IsActive nvarchar(1));

CREATE TABLE Registry (RegName nvarchar(100) PRIMARY KEY, RegValue nvarchar(200));

CREATE TABLE SalesFooter (FooterNo int PRIMARY KEY, Caption nvarchar(100), Enable bit);

CREATE TABLE Notif (NotifKey integer PRIMARY KEY AUTOINCREMENT, Header nvarchar(200), Detail nvarchar(4000), CreatedTimeStamp datetime);
CREATE TABLE NotifRecipient (NotifKey int, UserID nvarchar(50));

-- ---------------------------------------------------------------- lists
CREATE TABLE SalesAgent (SalesAgent nvarchar(12) PRIMARY KEY, IsActive nvarchar(1));
CREATE TABLE Location (Location nvarchar(8) PRIMARY KEY);
CREATE TABLE DebtorType (DebtorType nvarchar(20) PRIMARY KEY);
CREATE TABLE ItemGroup (ItemGroup nvarchar(20) PRIMARY KEY);
CREATE TABLE ItemType (ItemType nvarchar(20) PRIMARY KEY);
CREATE TABLE TaxType (TaxType nvarchar(14) PRIMARY KEY, TaxRate decimal(18,2), IsDefault nvarchar(1), SupplyPurchase nvarchar(1));
CREATE TABLE Terms (DisplayTerm nvarchar(30) PRIMARY KEY, Terms nvarchar(30));
CREATE TABLE PaymentMethod (PaymentMethod nvarchar(30) PRIMARY KEY, PaymentBy nvarchar(20));
CREATE TABLE Currency (CurrencyCode nvarchar(5) PRIMARY KEY, CurrencySymbol nvarchar(5), CurrencyRate decimal(18,6));

-- ---------------------------------------------------------------- debtors and stock
CREATE TABLE Debtor (
  AccNo nvarchar(12) PRIMARY KEY, CompanyName nvarchar(100), AccountGroup nvarchar(12),
  DebtorType nvarchar(20), DisplayTerm nvarchar(30), SalesAgent nvarchar(12), TaxType nvarchar(14),
  CurrencyCode nvarchar(5), CreditLimit decimal(18,2), OverdueLimit decimal(18,2),
  IsActive nvarchar(1), RegisterNo nvarchar(30),
  Address1 nvarchar(40), Address2 nvarchar(40), Address3 nvarchar(40), Address4 nvarchar(40),
  DeliverAddr1 nvarchar(40), DeliverAddr2 nvarchar(40), DeliverAddr3 nvarchar(40), DeliverAddr4 nvarchar(40),
  Attention nvarchar(40), Phone1 nvarchar(25), Phone2 nvarchar(25), Fax1 nvarchar(25), Fax2 nvarchar(25),
  EmailAddress nvarchar(80));

CREATE TABLE Item (
  ItemCode nvarchar(30) PRIMARY KEY, Description nvarchar(100), Desc2 nvarchar(100),
  ItemGroup nvarchar(20), ItemType nvarchar(20), SalesUOM nvarchar(8), TaxType nvarchar(14),
  IsActive nvarchar(1));

CREATE TABLE ItemUOM (
  ItemCode nvarchar(30), UOM nvarchar(8), BarCode nvarchar(30), Price decimal(18,2), Price2 decimal(18,2),
  MinSalePrice decimal(18,2), MaxSalePrice decimal(18,2), BalQty decimal(18,4),
  PRIMARY KEY (ItemCode, UOM));

CREATE TABLE ItemBalQty (
  ItemCode nvarchar(30), UOM nvarchar(8), Location nvarchar(8), BalQty decimal(18,4),
  PRIMARY KEY (ItemCode, UOM, Location));

-- ---------------------------------------------------------------- documents
-- Invoices (read only: price history views, debtor outstanding and aging).
CREATE TABLE IV (
  DocKey integer PRIMARY KEY, DocNo nvarchar(30), DocDate datetime, DueDate datetime,
  DebtorCode nvarchar(12), Description nvarchar(80), DisplayTerm nvarchar(30), CurrencyCode nvarchar(5),
  Total decimal(18,2), FinalTotal decimal(18,2), NetTotal decimal(18,2), Outstanding decimal(18,2));
CREATE TABLE IVDTL (
  DtlKey integer PRIMARY KEY, DocKey int, Seq int, ItemCode nvarchar(30), Description nvarchar(100),
  Qty decimal(18,4), UOM nvarchar(8), UnitPrice decimal(18,4), SubTotal decimal(18,2));

-- Sales order.
CREATE TABLE SO (
  DocKey integer PRIMARY KEY, DocNo nvarchar(30), DocDate datetime, DebtorCode nvarchar(12),
  Description nvarchar(80), Attention nvarchar(40), Remark1 nvarchar(40), RefDocNo nvarchar(30),
  Note nvarchar(4000), DisplayTerm nvarchar(30), Agent nvarchar(12), CurrencyCode nvarchar(5),
  Tax decimal(18,2), Footer1Param decimal(18,2), Footer1Amt decimal(18,2), Total decimal(18,2),
  FinalTotal decimal(18,2));
CREATE TABLE SODTL (
  DtlKey integer PRIMARY KEY, DocKey int, Seq int, ItemCode nvarchar(30), Description nvarchar(100),
  Location nvarchar(8), Qty decimal(18,4), UOM nvarchar(8), UnitPrice decimal(18,4), Discount nvarchar(50), DiscountAmt decimal(18,2),
  FOCQty decimal(18,4), TaxType nvarchar(14), TaxRate decimal(18,2), TaxableAmt decimal(18,2), SubTotal decimal(18,2));

-- Cash sale (PaymentMode 1 cash, 4 other; ReferPaymentDocKey points at its ARPayment).
CREATE TABLE CS (
  DocKey integer PRIMARY KEY, DocNo nvarchar(30), DocDate datetime, DebtorCode nvarchar(12),
  Description nvarchar(80), Attention nvarchar(40), Remark1 nvarchar(40), RefDocNo nvarchar(30),
  Note nvarchar(4000), DisplayTerm nvarchar(30), Agent nvarchar(12), SalesLocation nvarchar(8),
  CurrencyCode nvarchar(5), Tax decimal(18,2), Footer1Param decimal(18,2), Footer1Amt decimal(18,2),
  Total decimal(18,2), FinalTotal decimal(18,2), PaymentMode int, CashPayment decimal(18,2),
  ReferPaymentDocKey int);
CREATE TABLE CSDTL (
  DtlKey integer PRIMARY KEY, DocKey int, Seq int, ItemCode nvarchar(30), Description nvarchar(100),
  Location nvarchar(8), Qty decimal(18,4), UOM nvarchar(8), UnitPrice decimal(18,4), Discount nvarchar(50), DiscountAmt decimal(18,2),
  FOCQty decimal(18,4), TaxType nvarchar(14), TaxRate decimal(18,2), TaxableAmt decimal(18,2), SubTotal decimal(18,2));

-- Credit note (location per line).
CREATE TABLE CN (
  DocKey integer PRIMARY KEY, DocNo nvarchar(30), DocDate datetime, DebtorCode nvarchar(12),
  Description nvarchar(80), Attention nvarchar(40), Remark1 nvarchar(40), RefDocNo nvarchar(30),
  Note nvarchar(4000), DisplayTerm nvarchar(30), Agent nvarchar(12), CurrencyCode nvarchar(5),
  Tax decimal(18,2), Footer1Param decimal(18,2), Footer1Amt decimal(18,2), Total decimal(18,2),
  FinalTotal decimal(18,2));
CREATE TABLE CNDTL (
  DtlKey integer PRIMARY KEY, DocKey int, Seq int, ItemCode nvarchar(30), Description nvarchar(100),
  Location nvarchar(8), Qty decimal(18,4), UOM nvarchar(8), UnitPrice decimal(18,4), Discount nvarchar(50),
  DiscountAmt decimal(18,2), FOCQty decimal(18,4), TaxType nvarchar(14), TaxRate decimal(18,2),
  TaxableAmt decimal(18,2), SubTotal decimal(18,2));

-- AR payment (receipt).
CREATE TABLE ARPayment (
  DocKey integer PRIMARY KEY, DocNo nvarchar(30), DocNo2 nvarchar(30), DocDate datetime,
  DebtorCode nvarchar(12), CurrencyCode nvarchar(5), Description nvarchar(80), Note nvarchar(4000), PaymentAmt decimal(18,2));
CREATE TABLE ARPaymentDTL (
  DtlKey integer PRIMARY KEY, DocKey int, PaymentMethod nvarchar(30), ChequeNo nvarchar(30),
  PaymentAmt decimal(18,2));

-- ================================================================ sample book
INSERT INTO Profile VALUES ('Sample Trading Sdn Bhd', '123456-A', 'GST-0001', '1, Jalan Contoh', 'Taman Sampel',
  '50000 Kuala Lumpur', '', '03-1234 5678', '03-1234 5679',
  X'89504E470D0A1A0A0000000D49484452000000010000000108000000003A7E9B550000000A49444154789C63F80F0001010100B138F6140000000049454E44AE426082');

-- Password 'ADMIN', stored as uppercase hex MD5 of its UTF-8 bytes.
INSERT INTO Users VALUES ('ADMIN', 'ADMIN', '73ACD9A5972130B75066C82595A1FAE3', 'T');

INSERT INTO Registry VALUES ('UseTaxType', 'T'), ('InclusiveSalesGST', 'F');
INSERT INTO SalesFooter VALUES (1, 'Discount', 1);

INSERT INTO SalesAgent VALUES ('ADMIN', 'T');
INSERT INTO Location VALUES ('HQ');
INSERT INTO DebtorType VALUES ('RETAIL'), ('WHOLESALE');
INSERT INTO ItemGroup VALUES ('DRINK'), ('FOOD');
INSERT INTO ItemType VALUES ('TRADING');
INSERT INTO TaxType VALUES ('SR', 6, 'T', 'S'), ('ZR', 0, 'F', 'S'), ('TX', 6, 'F', 'P');
INSERT INTO Terms VALUES ('C.O.D.', 'Cash On Delivery'), ('30 Days', 'Net 30 Days');
INSERT INTO PaymentMethod VALUES ('CASH', 'Cash'), ('CHEQUE', 'Cheque');
INSERT INTO Currency VALUES ('MYR', 'RM', 1);

INSERT INTO Debtor VALUES
 ('300-A001', 'Alpha Mart', '300-0000', 'RETAIL', '30 Days', 'ADMIN', 'SR', 'MYR', 10000, 5000, 'T', '111111-A',
  '2, Jalan Alpha', 'Petaling Jaya', '', '', '2, Jalan Alpha', 'Petaling Jaya', '', '',
  'Ms Tan', '012-3456789', '', '', '', 'alpha@example.com'),
 ('300-B001', 'Beta Wholesale', '300-0000', 'WHOLESALE', 'C.O.D.', 'ADMIN', 'SR', 'MYR', 0, 0, 'T', '222222-B',
  '3, Jalan Beta', 'Shah Alam', '', '', NULL, NULL, NULL, NULL,
  'Mr Lee', '013-9876543', '', '', '', 'beta@example.com');

INSERT INTO Item VALUES
 ('COKE', 'Cola 325ml', 'Can', 'DRINK', 'TRADING', 'CAN', 'SR', 'T'),
 ('BREAD', 'White Bread', NULL, 'FOOD', 'TRADING', 'PCS', 'ZR', 'T'),
 ('SERVICE', 'Delivery Charge', NULL, NULL, NULL, 'UNIT', 'SR', 'T');

INSERT INTO ItemUOM VALUES
 ('COKE', 'CAN', '9550001000011', 2.50, 2.30, 2.00, 3.00, 240),
 ('COKE', 'CTN', '9550001000028', 55.00, 52.00, 50.00, 60.00, 10),
 ('BREAD', 'PCS', '9550002000010', 3.20, 3.00, 2.80, 3.50, 50),
 ('SERVICE', 'UNIT', NULL, 50.00, 0, 0, 0, 0);

INSERT INTO ItemBalQty VALUES
 ('COKE', 'CAN', 'HQ', 240), ('COKE', 'CTN', 'HQ', 10), ('BREAD', 'PCS', 'HQ', 50);

-- Two unpaid invoices of 300-A001: one 40 days old (overdue), one 10 days old.
INSERT INTO IV VALUES
 (1, 'I-000001', datetime('now','start of day','-40 days'), datetime('now','start of day','-10 days'),
  '300-A001', 'INVOICE', '30 Days', 'MYR', 116.60, 116.60, 116.60, 116.60),
 (2, 'I-000002', datetime('now','start of day','-10 days'), datetime('now','start of day','+20 days'),
  '300-A001', 'INVOICE', '30 Days', 'MYR', 58.30, 58.30, 58.30, 58.30);
INSERT INTO IVDTL VALUES
 (1, 1, 1, 'COKE', 'Cola 325ml', 2, 'CTN', 55.00, 110.00),
 (2, 1, 2, 'BREAD', 'White Bread', 2, 'PCS', 3.30, 6.60),
 (3, 2, 1, 'COKE', 'Cola 325ml', 1, 'CTN', 55.00, 55.00),
 (4, 2, 2, 'BREAD', 'White Bread', 1, 'PCS', 3.30, 3.30);
