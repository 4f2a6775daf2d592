-- The Velvatix database (Velvatix.mdb, a SQLite file under the DAO stand-in): the tables that
-- DrasaVan and PeachDB read and write. Text compares without case, as in Jet; an index that DAO
-- seeks as "Part" is named after its table, since SQLite index names are global.
-- Make one: sqlite3 Velvatix.mdb < Velvatix.sql
CREATE TABLE Info (CsgnYN BOOLEAN NOT NULL DEFAULT 0, CsgnWH TEXT COLLATE NOCASE, Pbsdate DATETIME, VelvatixDate DATETIME);
INSERT INTO Info (CsgnYN, CsgnWH, Pbsdate, VelvatixDate) VALUES (0, '', date('now'), date('now'));

CREATE TABLE VELVATIXInfo (SupressKitTrn BOOLEAN NOT NULL DEFAULT 0);
INSERT INTO VELVATIXInfo (SupressKitTrn) VALUES (0);

CREATE TABLE Product (Part TEXT COLLATE NOCASE, InStkQty DOUBLE, InStkVal DOUBLE, AveCost DOUBLE, LastCost DOUBLE,
    UseQtyMtd DOUBLE, UseQtyYtd DOUBLE, LocalQty DOUBLE, LocalVal DOUBLE, CustOrdQty DOUBLE,
    ZeroStock BOOLEAN NOT NULL DEFAULT 0, LastModified DATETIME);
CREATE INDEX Product_Part ON Product (Part);

CREATE TABLE ProdCsgn (Part TEXT COLLATE NOCASE, Area TEXT COLLATE NOCASE, InStkQty DOUBLE, InStkVal DOUBLE, AveCost DOUBLE,
    LastCost DOUBLE, UseQtyMtd DOUBLE, UseQtyYtd DOUBLE, LocalQty DOUBLE, LocalVal DOUBLE, CustOrdQty DOUBLE);
CREATE INDEX ProdCsgn_Part ON ProdCsgn (Part, Area);

CREATE TABLE ProdGrph (Part TEXT COLLATE NOCASE, Year INTEGER, Month INTEGER, UsageQty DOUBLE);
CREATE INDEX ProdGrph_Part ON ProdGrph (Part, Year, Month);

CREATE TABLE CsgnGrph (Part TEXT COLLATE NOCASE, Area TEXT COLLATE NOCASE, Year INTEGER, Month INTEGER, UsageQty DOUBLE);
CREATE INDEX CsgnGrph_Part ON CsgnGrph (Part, Area, Year, Month);

CREATE TABLE Kit (KitCode TEXT COLLATE NOCASE, KitPart TEXT COLLATE NOCASE, KitQty DOUBLE);

CREATE TABLE Stktrans (ID TEXT COLLATE NOCASE, Reference TEXT COLLATE NOCASE, FromArea TEXT COLLATE NOCASE,
    InvNo TEXT COLLATE NOCASE, DueDate TEXT COLLATE NOCASE, TrnType TEXT COLLATE NOCASE, Part TEXT COLLATE NOCASE,
    Supp DOUBLE, Cost DOUBLE, InStkQty DOUBLE, WHQty DOUBLE, BatchNo TEXT COLLATE NOCASE, Source TEXT COLLATE NOCASE);

-- A customer order's lines, as UpdateCustomerOrder stores them.
CREATE TABLE CustOrd (StoreCode TEXT COLLATE NOCASE, InvNo TEXT COLLATE NOCASE, Reference TEXT COLLATE NOCASE,
    Part TEXT COLLATE NOCASE, Supp DOUBLE, DueDate TEXT COLLATE NOCASE, BatchNo TEXT COLLATE NOCASE, Source TEXT COLLATE NOCASE);
