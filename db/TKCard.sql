CREATE TABLE IF NOT EXISTS TKCardH (
  TKType nvarchar(2) NULL,
  TKCust nvarchar(2) NULL,
  TKBatch nvarchar(12) NULL,
  TKNoB nvarchar(12) NULL,
  TKNoE nvarchar(12) NULL,
  TKCount decimal(6,0) NULL,
  TKPrice decimal(12,2) NULL,
  TKAmt decimal(12,2) NULL,
  TKDateS datetime NULL,
  TKValidDate datetime NULL
);
CREATE TABLE IF NOT EXISTS TKCardI (
  TKDateS datetime NULL,
  TKType nvarchar(2) NULL,
  TKCust nvarchar(2) NULL,
  TKBatch nvarchar(12) NULL,
  TKValidDate datetime NULL,
  TKNo nvarchar(24) NULL,
  TKPrice decimal(8,2) NULL,
  TKUseAmt decimal(8,2) NULL,
  DelMark nvarchar(1) NULL
);
CREATE TABLE IF NOT EXISTS TKCardUse (
  TKDateU datetime NULL,
  TKBatch nvarchar(12) NULL,
  TKNo nvarchar(24) NULL,
  TKUseAmt decimal(8,2) NULL,
  TKBalance decimal(8,2) NULL,
  StoreID nvarchar(6) NULL
);
