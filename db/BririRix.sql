-- BririRix: the export definitions of src/BririRix (once GExport.mdb, [Database] BririRix of
-- g7/Ini/BririRix.ini) and its work tables ([WorkDatabase] GReportExport: ReportLine here, Tmp and
-- Sort are dropped and created by each run), with the tables and columns that its SQL reads and
-- writes. Booleans are smallint (GBasic writes them as 1/0); dates are timestamp; enum values are
-- stored as their numbers.
-- dsn: BririRix
-- dsn: GReportExport
CREATE TABLE Batch (
  CompanyCode varchar(50) NOT NULL,
  Code varchar(50) NOT NULL,
  Label varchar(255),
  BatchPath varchar(255),
  BatchPathLine varchar(50),
  AppendFile smallint DEFAULT 0,
  AllowAutomatic smallint DEFAULT 0,
  TraceLevel integer DEFAULT 0,
  ArchivePath varchar(255),
  LastEndDate timestamp,
  DefaultStartDate integer DEFAULT 0,
  DefaultEndDate integer DEFAULT 0,
  DefaultStartDateOffset integer DEFAULT 0,
  DefaultEndDateOffset integer DEFAULT 0,
  ShellCmd varchar(255),
  CultureName varchar(50),
  EncodingMode integer DEFAULT 0,
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE BatchExport (
  CompanyCode varchar(50) NOT NULL,
  Batch_Code varchar(50) NOT NULL,
  Export_Code varchar(50) NOT NULL,
  NumOrder integer DEFAULT 0
);
CREATE TABLE Export (
  CompanyCode varchar(50) NOT NULL,
  Code varchar(50) NOT NULL,
  Label varchar(255),
  GroupTableExp smallint DEFAULT 0,
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE ExportTableExp (
  CompanyCode varchar(50) NOT NULL,
  Export_Code varchar(50) NOT NULL,
  TableExp_Code varchar(50) NOT NULL,
  NumOrder integer DEFAULT 0
);
CREATE TABLE TableExp (
  CompanyCode varchar(50) NOT NULL,
  Code varchar(50) NOT NULL,
  Label varchar(255),
  TypeExp integer DEFAULT 0,
  WorkingDate integer DEFAULT 0,
  "offset" integer DEFAULT 0,
  Line_Code varchar(50),
  Limit_Code varchar(50),
  HeadLineType integer DEFAULT 0,
  StartSectionTag varchar(255),
  EndSectionTag varchar(255),
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE Line (
  CompanyCode varchar(50) NOT NULL,
  Code varchar(50) NOT NULL,
  Label varchar(255),
  TypeExp integer DEFAULT 0,
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE ColExp (
  CompanyCode varchar(50) NOT NULL,
  Line_Code varchar(50) NOT NULL,
  RefInfo_Code integer DEFAULT 0,
  Translation_Code varchar(50),
  Operation integer DEFAULT 0,
  LateFunction integer DEFAULT 0,
  EarlyFunction integer DEFAULT 0,
  Sort integer DEFAULT 0,
  Visible smallint DEFAULT 0,
  Val varchar(255),
  SizeMin integer DEFAULT 0,
  SizeMax integer DEFAULT 0,
  AllowEmpty smallint DEFAULT 0,
  AllowZero smallint DEFAULT 0,
  FormatCol varchar(255),
  Comment varchar(255),
  NumCounter_Code varchar(50),
  BalancingGroup smallint DEFAULT 0,
  NumOrder integer DEFAULT 0
);
CREATE TABLE Translation (
  CompanyCode varchar(50) NOT NULL,
  Code varchar(50) NOT NULL,
  Label varchar(255),
  RefInfo_Code integer DEFAULT 0,
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE TranslationItem (
  CompanyCode varchar(50) NOT NULL,
  Translation_Code varchar(50) NOT NULL,
  Val varchar(255),
  ValTrans varchar(255)
);
CREATE TABLE "limit" (
  CompanyCode varchar(50) NOT NULL,
  Code varchar(50) NOT NULL,
  Label varchar(255),
  Comment varchar(255),
  PRIMARY KEY (CompanyCode, Code)
);
CREATE TABLE LimitCriteria (
  CompanyCode varchar(50) NOT NULL,
  Limit_Code varchar(50) NOT NULL,
  Criteria integer DEFAULT 0,
  Comparison integer DEFAULT 0,
  Val varchar(255)
);
CREATE TABLE NumCounter (
  CompanyCode varchar(50) NOT NULL,
  Code varchar(50) NOT NULL,
  Label varchar(255),
  CurrentValue double precision DEFAULT 0,
  EndValue double precision DEFAULT 0,
  StepValue double precision DEFAULT 0,
  Comment varchar(255),
  PRIMARY KEY (CompanyCode, Code)
);
-- GMLine.CreateTmpTable and CreateSortTable declare the date columns of Tmp and Sort as Datetime.
CREATE DOMAIN Datetime AS timestamp;
-- Filled by GMLine.RunToFilePath for the line report.
CREATE TABLE ReportLine (
  NumOrder integer DEFAULT 0,
  RefInfo_Code integer DEFAULT 0,
  RefInfo_Label varchar(255),
  Translation_Code varchar(50),
  Operation_Label varchar(255),
  LateFunction_Label varchar(255),
  EarlyFunction_Label varchar(255),
  Sort_Label varchar(255),
  Val varchar(255),
  FormatCol varchar(255),
  SizeMin integer DEFAULT 0,
  SizeMax integer DEFAULT 0,
  Visible smallint DEFAULT 0,
  AllowZero smallint DEFAULT 0,
  AllowEmpty smallint DEFAULT 0,
  BalancingGroup smallint DEFAULT 0,
  Comment varchar(255)
);
