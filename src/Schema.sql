-- Tables of DiagramControl (SQL Server). ApplikationArchitektur is read and written by column
-- position: 0 applikationnr, page n's diagram file at 2n-1 and its JPEG image at 2n.
CREATE TABLE ApplikationArchitektur (
    applikationnr int PRIMARY KEY,
    Architekturfile1 varbinary(max) NULL,
    Architekturbild1 varbinary(max) NULL,
    Architekturfile2 varbinary(max) NULL,
    Architekturbild2 varbinary(max) NULL,
    Architekturfile3 varbinary(max) NULL,
    Architekturbild3 varbinary(max) NULL,
    Architekturfile4 varbinary(max) NULL,
    Architekturbild4 varbinary(max) NULL
);

-- One row per diagram shape. Rows are deleted and inserted anew on every save.
CREATE TABLE ApplikationArchitekturObject (
    Id int IDENTITY(1,1) PRIMARY KEY,
    Applikationnr int NULL,
    Guid nvarchar(50) NULL,
    Name nvarchar(255) NULL,
    Description nvarchar(2000) NULL,
    Erstellt_am datetime NULL,
    Mutiert_am datetime NULL,
    ImageNo int NULL,
    Mutierer int NULL
);

-- Child tables: several rows per shape Guid.
CREATE TABLE ApplikationArchitekturObjectdb (
    Id int IDENTITY(1,1) PRIMARY KEY,
    Guid nvarchar(50) NULL,
    Datenbank nvarchar(255) NULL,
    Beschreibung nvarchar(2000) NULL
);

CREATE TABLE ApplikationArchitekturObjectAppl (
    Id int IDENTITY(1,1) PRIMARY KEY,
    Guid nvarchar(50) NULL,
    Applikation nvarchar(255) NULL,
    Beschreibung nvarchar(2000) NULL
);

CREATE TABLE ApplikationArchitekturObjectVirt (
    Id int IDENTITY(1,1) PRIMARY KEY,
    Guid nvarchar(50) NULL,
    Applikation nvarchar(255) NULL,
    Beschreibung nvarchar(2000) NULL
);

CREATE TABLE ApplikationArchitekturObjectSST (
    Id int IDENTITY(1,1) PRIMARY KEY,
    Guid nvarchar(50) NULL,
    SST nvarchar(255) NULL,
    Beschreibung nvarchar(2000) NULL,
    SSTType nvarchar(255) NULL
);
