-- Stand-in for the shop database on SQL Server: the tables and columns that the tool reads and
-- writes, on MariaDB (InnoDB, utf8mb4), with small sample data. stubs/run.sh loads it into the
-- database DMC; running it again resets every table to this data.
SET default_storage_engine = InnoDB;
DROP TABLE IF EXISTS MstCommon, MstShop, MstCollectKind, MstNumberManagement, SysSettingData,
  TblClient, TblClientDelivery, TblRockInfo,
  TblActingDelivery, TblClientAgreement, TblClientAgreementRireki, TblClientCollectInfoRireki,
  TblClientCourseRireki, TblClientFamily, TblClientGetPoint, TblClientPointCalc, TblClientPointRireki,
  TblClientPointSet, TblClientSeikyuInfo, TblClientSupport, TblContract, TblContractRireki, TblClientMemo,
  TblMisyukin, TblNohin, TblNyukin, TblPoint, TblSeikyu, TblSeikyu_Gassan, TblSeikyu_KozaCreate, TblSime,
  TblSimeRireki, TblSpotRireki;

CREATE TABLE MstCommon (HanbaitenID INT NOT NULL, MstNo INT NOT NULL, MstSubNo INT NOT NULL,
  Note VARCHAR(100), PRIMARY KEY (HanbaitenID, MstNo, MstSubNo));
CREATE TABLE MstShop (Shop_ID INT NOT NULL PRIMARY KEY, HanbaitenID INT NOT NULL, Shop_CD VARCHAR(3) NOT NULL,
  Shop_Name VARCHAR(50) NOT NULL, Shop_BackUpOutputDrive VARCHAR(100), Shop_BackUpGene INT,
  DEL_FLG INT NOT NULL DEFAULT 0);
CREATE TABLE MstCollectKind (CollectKindID INT NOT NULL PRIMARY KEY, HanbaitenID INT NOT NULL,
  ManegementYM INT, DEL_FLG INT NOT NULL DEFAULT 0);
CREATE TABLE MstNumberManagement (HanbaitenID INT NOT NULL, TableName VARCHAR(50) NOT NULL,
  IDCount INT NOT NULL, PRIMARY KEY (HanbaitenID, TableName));
CREATE TABLE SysSettingData (HanbaitenID INT NOT NULL PRIMARY KEY, KakoSansyoFLG INT NOT NULL DEFAULT 0);
CREATE TABLE TblClient (ClientID INT NOT NULL PRIMARY KEY, HanbaitenID INT NOT NULL, ShopID INT NOT NULL,
  ClientCD VARCHAR(6) NOT NULL, ClientName VARCHAR(50) NOT NULL, CollectId INT NOT NULL DEFAULT 0,
  DEL_FLG INT NOT NULL DEFAULT 0);
CREATE TABLE TblClientDelivery (ClientID INT NOT NULL, ShopID INT NOT NULL, DeliveryId INT NOT NULL);
CREATE TABLE TblRockInfo (HanbaitenId INT NOT NULL, ShopID INT NOT NULL, ProcType_ID INT NOT NULL,
  ClientID INT NOT NULL, ClientCD VARCHAR(6), ClientName VARCHAR(50), DeliveryId INT NOT NULL,
  CollectId INT NOT NULL, PCNAME VARCHAR(50) NOT NULL, USERNAME VARCHAR(50) NOT NULL, ADDDATE VARCHAR(30),
  AuthorityID INT NOT NULL, UpdateJudge INT NOT NULL);
CREATE TABLE TblActingDelivery (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblClientAgreement (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblClientAgreementRireki (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblClientCollectInfoRireki (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblClientCourseRireki (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblClientFamily (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblClientGetPoint (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblClientPointCalc (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblClientPointRireki (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblClientPointSet (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblClientSeikyuInfo (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblClientSupport (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblContract (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblContractRireki (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblClientMemo (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblMisyukin (ClientID INT NOT NULL, Shop_ID INT NOT NULL);
CREATE TABLE TblNohin (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblNyukin (ClientID INT NOT NULL, Shop_ID INT NOT NULL);
CREATE TABLE TblPoint (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblSeikyu (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblSeikyu_Gassan (ClientID INT NOT NULL, Shop_ID INT NOT NULL);
CREATE TABLE TblSeikyu_KozaCreate (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblSime (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblSimeRireki (ClientID INT NOT NULL, ShopID INT NOT NULL);
CREATE TABLE TblSpotRireki (ClientID INT NOT NULL, ShopID INT NOT NULL);

INSERT INTO MstCommon VALUES (1, 0, 0, '3.2.1'), (1, 0, 1, '2024/09/10');
INSERT INTO MstShop VALUES (1, 1, '001', '本店', 'D:\\Backup', 3, 0), (2, 1, '002', '北町店', NULL, NULL, 0),
  (3, 1, '003', '南町店', NULL, NULL, 0), (4, 1, '004', '旧駅前店', NULL, NULL, 1);
INSERT INTO MstCollectKind VALUES (1, 1, 202409, 0);
INSERT INTO MstNumberManagement VALUES (1, 'TblClient', 5);
INSERT INTO SysSettingData VALUES (1, 0);
INSERT INTO TblClient VALUES (1, 1, 1, '000001', '青木 一郎', 11, 0), (2, 1, 1, '000002', '井上 花子', 12, 0),
  (3, 1, 1, '000003', '上田 次郎', 11, 0), (4, 1, 2, '000004', '江藤 三郎', 21, 0),
  (5, 1, 4, '000005', '小川 春子', 41, 0);
INSERT INTO TblClientDelivery SELECT ClientID, ShopID, ShopID * 100 + 1 FROM TblClient;
INSERT INTO TblActingDelivery SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblClientAgreement SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblClientAgreementRireki SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblClientCollectInfoRireki SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblClientCourseRireki SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblClientFamily SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblClientGetPoint SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblClientPointCalc SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblClientPointRireki SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblClientPointSet SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblClientSeikyuInfo SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblClientSupport SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblContract SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblContractRireki SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblClientMemo SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblMisyukin SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblNohin SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblNyukin SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblPoint SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblSeikyu SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblSeikyu_Gassan SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblSeikyu_KozaCreate SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblSime SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblSimeRireki SELECT ClientID, ShopID FROM TblClient;
INSERT INTO TblSpotRireki SELECT ClientID, ShopID FROM TblClient;
