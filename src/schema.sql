-- The inventory database that ClsSql and Cls_Report_Transfer_Receipt read: the tables and columns
-- that their SQL names. MariaDB, started with lower_case_table_names=1 (the SQL mixes the case of
-- table names).

create table Property (
  YearSetting int not null
);

create table ProductLevel (
  ProductLevelID int primary key,
  ProductLevelName varchar(100) not null,
  ProductLevelOrder int not null default 0,
  IsInv tinyint not null default 0,
  DatabaseName varchar(100),
  IpAddress varchar(50)
);

create table Staffs (
  StaffID int primary key,
  StaffRoleID int not null,
  StaffFirstName varchar(100),
  StaffLastName varchar(100)
);

create table StaffRoleAccessInventory (
  StaffRoleID int not null,
  ProductLevelID int not null
);

create table VendorGroup (
  VendorGroupID int primary key,
  VendorGroupCode varchar(50),
  VendorGroupName varchar(100),
  ShopID int not null,
  Deleted tinyint not null default 0
);

create table Vendors (
  VendorID int primary key,
  VendorGroupID int not null,
  VendorCode varchar(50),
  VendorName varchar(100),
  ShopID int not null,
  Deleted tinyint not null default 0
);

create table MaterialGroup (
  MaterialGroupID int primary key,
  MaterialGroupCode varchar(50),
  MaterialGroupName varchar(100),
  Deleted tinyint not null default 0
);

create table MaterialDept (
  MaterialDeptID int primary key,
  MaterialGroupID int not null,
  MaterialDeptCode varchar(50),
  MaterialDeptName varchar(100),
  Deleted tinyint not null default 0
);

create table Materials (
  MaterialID int primary key,
  MaterialDeptID int not null,
  MaterialCode varchar(50),
  MaterialName varchar(100),
  UnitName varchar(50),
  Deleted tinyint not null default 0
);

create table ProductGroup (
  ProductGroupID int primary key,
  ProductGroupCode varchar(50),
  ProductGroupName varchar(100),
  IsComment tinyint not null default 0,
  Deleted tinyint not null default 0
);

create table ProductDept (
  ProductDeptID int primary key,
  ProductGroupID int not null,
  ProductDeptCode varchar(50),
  ProductDeptName varchar(100),
  Deleted tinyint not null default 0
);

create table Products (
  ProductID int primary key,
  ProductDeptID int not null,
  ProductCode varchar(50),
  ProductName varchar(100),
  ProductName1 varchar(100),
  Deleted tinyint not null default 0
);

create table DocumentType (
  DocumentTypeID int primary key,
  DocumentTypeName varchar(100),
  DocumentTypeHeader varchar(10),
  IsAddReduceDoc tinyint not null default 0,
  Deleted tinyint not null default 0
);

-- ShopID is the inventory (ProductLevelID) that holds the document; OtherInventoryID is the other
-- inventory of a transfer: where a transfer-out goes, where a transfer-in came from.
create table Document (
  DocumentID int not null,
  ShopID int not null,
  DocumentTypeID int not null,
  DocumentNumber int not null,
  DocumentMonth int not null,
  DocumentYear int not null,
  DocumentDate datetime not null,
  DocumentStatus int not null,
  VendorID int,
  InvoiceReference varchar(50),
  Remark varchar(200),
  OtherInventoryID int,
  DocumentIdRef int,
  DocIdRefShopId int,
  primary key (DocumentID, ShopID)
);

create table DocDetail (
  DocumentID int not null,
  ShopID int not null,
  ProductID int not null,
  Qty decimal(18,2) not null,
  PricePerUnit decimal(18,2) not null,
  Discount decimal(18,2) not null default 0,
  TotalPriceExcludeVAT decimal(18,2) not null,
  VAT decimal(18,2) not null default 0
);
