-- Schema of the stock transfer / receipt report (MariaDB)
CREATE TABLE ProductLevel (
    ProductLevelID INT PRIMARY KEY,
    ProductLevelName VARCHAR(100) NOT NULL,
    IpAddress VARCHAR(50) NOT NULL DEFAULT '',
    DatabaseName VARCHAR(50) NOT NULL DEFAULT ''
);
CREATE TABLE Staffs (
    StaffID INT PRIMARY KEY,
    StaffName VARCHAR(100) NOT NULL
);
CREATE TABLE StaffProductLevel (
    StaffID INT NOT NULL,
    ProductLevelID INT NOT NULL,
    PRIMARY KEY (StaffID, ProductLevelID)
);
CREATE TABLE MaterialGroup (
    MaterialGroupID INT PRIMARY KEY,
    ShopID INT NOT NULL,
    MaterialGroupName VARCHAR(100) NOT NULL
);
CREATE TABLE MaterialDept (
    MaterialDeptID INT PRIMARY KEY,
    ShopID INT NOT NULL,
    MaterialGroupID INT NOT NULL,
    MaterialDeptName VARCHAR(100) NOT NULL
);
CREATE TABLE Materials (
    MaterialID INT PRIMARY KEY,
    ShopID INT NOT NULL,
    MaterialDeptID INT NOT NULL,
    MaterialCode VARCHAR(30) NOT NULL,
    MaterialName VARCHAR(100) NOT NULL,
    UnitName VARCHAR(30) NOT NULL
);
CREATE TABLE VendorGroup (
    VendorGroupID INT PRIMARY KEY,
    ShopID INT NOT NULL,
    VendorGroupName VARCHAR(100) NOT NULL
);
CREATE TABLE Vendors (
    VendorID INT NOT NULL,
    ShopID INT NOT NULL,
    VendorGroupID INT NOT NULL,
    VendorCode VARCHAR(30) NOT NULL,
    VendorName VARCHAR(100) NOT NULL,
    PRIMARY KEY (VendorID, ShopID)
);
CREATE TABLE DocumentType (
    DocumentTypeID INT PRIMARY KEY,
    DocumentTypeName VARCHAR(100) NOT NULL,
    AddReduce TINYINT NOT NULL DEFAULT 0
);
CREATE TABLE Document (
    DocumentID INT PRIMARY KEY,
    DocumentTypeID INT NOT NULL,
    DocumentNumber VARCHAR(30) NOT NULL,
    DocumentDate DATE NOT NULL,
    DocumentStatus TINYINT NOT NULL,
    ProductLevelID INT NOT NULL,
    ToProductLevelID INT NULL,
    VendorID INT NULL,
    VendorShopID INT NULL
);
CREATE TABLE DocDetail (
    DocDetailID INT PRIMARY KEY,
    DocumentID INT NOT NULL,
    MaterialID INT NOT NULL,
    Amount DECIMAL(18,2) NOT NULL,
    PricePerUnit DECIMAL(18,2) NOT NULL DEFAULT 0,
    Discount DECIMAL(18,2) NOT NULL DEFAULT 0
);
