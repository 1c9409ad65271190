-- Schema of the MES4 database (DSN ZalleviaMES) for MariaDB, loaded by stubs/AccessDb/start.sh.
-- Tables and columns as the code of 011_MES4 and 001_CalculateWorkingtime uses them; a primary key on each
-- (the table editor saves through OdbcCommandBuilder); Yes/No columns are BIT(1) so they arrive as Boolean; a number
-- column that may be left out of an INSERT defaults to 0, as a new number column of the original engine does.

CREATE TABLE `tblOrder` (
  `ONo` INT NOT NULL,
  `PlanedStart` DATETIME,
  `PlanedEnd` DATETIME,
  `Start` DATETIME,
  `End` DATETIME,
  `CNo` INT DEFAULT 0,
  `State` INT DEFAULT 0,
  `Enabled` BIT(1) NOT NULL DEFAULT b'0',
  `Release` DATETIME,
  PRIMARY KEY (`ONo`)
);

-- The finished-order tables have the columns of their active tables: rows move over by INSERT ... SELECT *.
CREATE TABLE `tblFinOrder` LIKE `tblOrder`;

CREATE TABLE `tblOrderPos` (
  `ONo` INT NOT NULL,
  `OPos` INT NOT NULL,
  `PlanedStart` DATETIME,
  `PlanedEnd` DATETIME,
  `Start` DATETIME,
  `End` DATETIME,
  `WPNo` INT DEFAULT 0,
  `StepNo` INT DEFAULT 0,
  `MainOPos` INT DEFAULT 0,
  `State` INT DEFAULT 0,
  `ResourceID` INT DEFAULT 0,
  `OpNo` INT DEFAULT 0,
  `WONo` INT DEFAULT 0,
  `PNo` INT DEFAULT 0,
  `Error` BIT(1) NOT NULL DEFAULT b'0',
  `subOrderBlocked` BIT(1) NOT NULL DEFAULT b'0',
  PRIMARY KEY (`ONo`, `OPos`)
);

CREATE TABLE `tblFinOrderPos` LIKE `tblOrderPos`;

CREATE TABLE `tblStep` (
  `WPNo` INT DEFAULT 0,
  `StepNo` INT NOT NULL,
  `ONo` INT NOT NULL,
  `OPos` INT NOT NULL,
  `Description` VARCHAR(255),
  `OpNo` INT DEFAULT 0,
  `NextStepNo` INT DEFAULT 0,
  `FirstStep` BIT(1) NOT NULL DEFAULT b'0',
  `ErrorStepNo` INT DEFAULT 0,
  `NewPNo` INT DEFAULT 0,
  `PlanedStart` DATETIME,
  `PlanedEnd` DATETIME,
  `Start` DATETIME,
  `End` DATETIME,
  `OpNoType` INT DEFAULT 0,
  `ResourceID` INT DEFAULT 0,
  `TransportTime` INT DEFAULT 0,
  `ErrorStep` BIT(1) NOT NULL DEFAULT b'0',
  `ElectricEnergyCalc` DOUBLE DEFAULT 0,
  `CompressedAirCalc` DOUBLE DEFAULT 0,
  PRIMARY KEY (`ONo`, `OPos`, `StepNo`)
);

CREATE TABLE `tblFinStep` LIKE `tblStep`;
ALTER TABLE `tblFinStep` ADD `ElectricEnergyReal` DOUBLE DEFAULT 0, ADD `CompressedAirReal` DOUBLE DEFAULT 0, ADD `FID` INT DEFAULT 0;

CREATE TABLE `tblStepParameter` (
  `WPNo` INT DEFAULT 0,
  `StepNo` INT NOT NULL,
  `ONo` INT NOT NULL,
  `OPos` INT NOT NULL,
  `ParameterNo` INT NOT NULL,
  `Parameter` INT DEFAULT 0,
  PRIMARY KEY (`ONo`, `OPos`, `StepNo`, `ParameterNo`)
);

CREATE TABLE `tblFinStepParameter` LIKE `tblStepParameter`;

CREATE TABLE `tblStepDef` (
  `WPNo` INT NOT NULL,
  `StepNo` INT NOT NULL,
  `Description` VARCHAR(255),
  `OpNo` INT DEFAULT 0,
  `NextStepNo` INT DEFAULT 0,
  `FirstStep` BIT(1) NOT NULL DEFAULT b'0',
  `ErrorStepNo` INT DEFAULT 0,
  `NewPNo` INT DEFAULT 0,
  `OpNoType` INT DEFAULT 0,
  `ResourceID` INT DEFAULT 0,
  `TransportTime` INT DEFAULT 0,
  `ErrorStep` BIT(1) NOT NULL DEFAULT b'0',
  `SqlWrite` LONGTEXT,
  `WorkingTimeCalc` INT DEFAULT 0,
  PRIMARY KEY (`WPNo`, `StepNo`)
);

CREATE TABLE `tblStepParameterDef` (
  `WPNo` INT NOT NULL,
  `StepNo` INT NOT NULL,
  `ParameterNo` INT NOT NULL,
  `Parameter` INT DEFAULT 0,
  `ParameterType` INT DEFAULT 0,
  `QueryChooseParameter` LONGTEXT,
  PRIMARY KEY (`WPNo`, `StepNo`, `ParameterNo`)
);

CREATE TABLE `tblWorkPlanDef` (
  `WPNo` INT NOT NULL,
  `Description` VARCHAR(255),
  `Type` INT DEFAULT 0,
  `Short` VARCHAR(255),
  `PictureNo` INT DEFAULT 0,
  `PNo` INT DEFAULT 0,
  PRIMARY KEY (`WPNo`)
);

CREATE TABLE `tblWorkPlanType` (
  `Type` INT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`Type`)
);

CREATE TABLE `tblParts` (
  `PNo` INT NOT NULL,
  `Type` INT DEFAULT 0,
  `Description` VARCHAR(255),
  `Picture` VARCHAR(255),
  `WPNo` INT DEFAULT 0,
  `BasePallet` INT DEFAULT 0,
  `MrpType` INT DEFAULT 0,
  `SafetyStock` INT DEFAULT 0,
  `LotSize` INT DEFAULT 0,
  PRIMARY KEY (`PNo`)
);

CREATE TABLE `tblPartsType` (
  `Type` INT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`Type`)
);

CREATE TABLE `tblMrpType` (
  `ID` INT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`ID`)
);

-- The group is Id to most forms and PNoGroup to EditUtility, EditUtilityPos and EditUtilityAllPos: both hold it.
CREATE TABLE `tblPNoGroup` (
  `Id` INT NOT NULL,
  `PNo` INT NOT NULL,
  `PNoGroup` INT DEFAULT 0,
  PRIMARY KEY (`Id`, `PNo`)
);
CREATE TRIGGER `tblPNoGroupInsert` BEFORE INSERT ON `tblPNoGroup` FOR EACH ROW SET NEW.PNoGroup = NEW.Id;
CREATE TRIGGER `tblPNoGroupUpdate` BEFORE UPDATE ON `tblPNoGroup` FOR EACH ROW SET NEW.PNoGroup = NEW.Id;

CREATE TABLE `tblPNoGroupDef` (
  `Id` INT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`Id`)
);

CREATE TABLE `tblBuffer` (
  `ResourceId` INT NOT NULL,
  `BufNo` INT NOT NULL,
  `Description` VARCHAR(255),
  `Type` INT DEFAULT 0,
  `BeltNo` INT DEFAULT 0,
  PRIMARY KEY (`ResourceId`, `BufNo`)
);

CREATE TABLE `tblBufferType` (
  `Type` INT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`Type`)
);

CREATE TABLE `tblBufferPos` (
  `ResourceId` INT NOT NULL,
  `BufNo` INT NOT NULL,
  `BufPos` INT NOT NULL,
  `PNo` INT DEFAULT 0,
  `ONo` INT DEFAULT 0,
  `OPos` INT DEFAULT 0,
  `PalletID` INT DEFAULT 0,
  `BoxID` INT DEFAULT 0,
  `TimeStamp` DATETIME,
  `Type` INT DEFAULT 0,
  `Zone` INT DEFAULT 0,
  `PNoGroup` INT DEFAULT 0,
  `Booked` BIT(1) NOT NULL DEFAULT b'0',
  PRIMARY KEY (`ResourceId`, `BufNo`, `BufPos`)
);

CREATE TABLE `tblBookedBufMsg` (
  `resResource` INT NOT NULL,
  `ResourceId` INT NOT NULL,
  `BufNo` INT NOT NULL,
  `BufPos` INT NOT NULL,
  `EventPos` INT DEFAULT 0,
  PRIMARY KEY (`resResource`, `ResourceId`, `BufNo`, `BufPos`)
);

CREATE TABLE `tblBox` (
  `BoxPNo` INT NOT NULL,
  `BoxID` INT NOT NULL,
  `ONo` INT DEFAULT 0,
  `OPos` INT DEFAULT 0,
  `Full` BIT(1) NOT NULL DEFAULT b'0',
  PRIMARY KEY (`BoxPNo`, `BoxID`)
);

CREATE TABLE `tblBoxDef` (
  `BoxPNo` INT NOT NULL,
  `Count` INT DEFAULT 0,
  `PosCount` INT DEFAULT 0,
  PRIMARY KEY (`BoxPNo`)
);

CREATE TABLE `tblBoxPos` (
  `BoxPos` INT NOT NULL,
  `BoxPNo` INT NOT NULL,
  `BoxID` INT NOT NULL,
  `ONo` INT DEFAULT 0,
  `OPos` INT DEFAULT 0,
  `PNo` INT DEFAULT 0,
  `PNoGroup` INT DEFAULT 0,
  PRIMARY KEY (`BoxPNo`, `BoxID`, `BoxPos`)
);

CREATE TABLE `tblCarrier` (
  `CarrierTypeID` INT NOT NULL,
  `CarrierID` INT NOT NULL,
  `ONo` INT DEFAULT 0,
  `OPos` INT DEFAULT 0,
  `PNo` INT DEFAULT 0,
  `PNoGroup` INT DEFAULT 0,
  PRIMARY KEY (`CarrierTypeID`, `CarrierID`)
);

CREATE TABLE `tblCarrierDef` (
  `CarrierTypeID` INT NOT NULL,
  `PNo` INT DEFAULT 0,
  `Count` INT DEFAULT 0,
  `PosCount` INT DEFAULT 0,
  PRIMARY KEY (`CarrierTypeID`)
);

CREATE TABLE `tblPallet` (
  `PalletPNo` INT NOT NULL,
  `PalletID` INT NOT NULL,
  `ONo` INT DEFAULT 0,
  `OPos` INT DEFAULT 0,
  `PNo` INT DEFAULT 0,
  PRIMARY KEY (`PalletPNo`, `PalletID`)
);

CREATE TABLE `tblPalletDef` (
  `PalletPNo` INT NOT NULL,
  `Count` INT DEFAULT 0,
  `PosCount` INT DEFAULT 0,
  PRIMARY KEY (`PalletPNo`)
);

CREATE TABLE `tblPalletPos` (
  `PalletPos` INT NOT NULL,
  `PalletPNo` INT NOT NULL,
  `PalletID` INT NOT NULL,
  `ONo` INT DEFAULT 0,
  `OPos` INT DEFAULT 0,
  `PNo` INT DEFAULT 0,
  PRIMARY KEY (`PalletPNo`, `PalletID`, `PalletPos`)
);

CREATE TABLE `tblCustomer` (
  `CNo` INT NOT NULL,
  `FirstName` VARCHAR(255),
  `LastName` VARCHAR(255),
  `Address` VARCHAR(255),
  `Phone` VARCHAR(255),
  `E-Mail` VARCHAR(255),
  `Company` VARCHAR(255),
  PRIMARY KEY (`CNo`)
);

CREATE TABLE `tblResource` (
  `ResourceID` INT NOT NULL,
  `ResourceName` VARCHAR(255),
  `Description` VARCHAR(255),
  `PlcType` INT DEFAULT 0,
  `IP` VARCHAR(255),
  `Picture` VARCHAR(255),
  `ParallelProcessing` BIT(1) NOT NULL DEFAULT b'0',
  `WebPage` VARCHAR(255),
  `DefaultBrowser` BIT(1) NOT NULL DEFAULT b'0',
  `TopologyType` INT DEFAULT 0,
  PRIMARY KEY (`ResourceID`)
);

CREATE TABLE `tblResourceOperation` (
  `ResourceID` INT NOT NULL,
  `OpNo` INT NOT NULL,
  `WorkingTime` INT DEFAULT 0,
  `OffsetTime` INT DEFAULT 0,
  `ElectricEnergy` DOUBLE DEFAULT 0,
  `CompressedAir` DOUBLE DEFAULT 0,
  PRIMARY KEY (`ResourceID`, `OpNo`)
);

CREATE TABLE `tblOperation` (
  `OpNo` INT NOT NULL,
  `Description` VARCHAR(255),
  `Type` INT DEFAULT 0,
  `Short` VARCHAR(255),
  PRIMARY KEY (`OpNo`)
);

CREATE TABLE `tblOperationParameter` (
  `OpNo` INT NOT NULL,
  `ParameterNo` INT NOT NULL,
  `Description` VARCHAR(255),
  `DataType` INT DEFAULT 0,
  `LowLimit` INT DEFAULT 0,
  `HighLimit` INT DEFAULT 0,
  `ParameterType` INT DEFAULT 0,
  `Parameter` INT DEFAULT 0,
  `QuerryChooseParameter` LONGTEXT,
  `ValueType` INT DEFAULT 0,
  `StringLength` INT DEFAULT 0,
  PRIMARY KEY (`OpNo`, `ParameterNo`)
);

CREATE TABLE `tblParameterTypes` (
  `Type` INT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`Type`)
);

CREATE TABLE `tblParameterValueTypes` (
  `Type` INT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`Type`)
);

CREATE TABLE `tblPlcType` (
  `Type` INT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`Type`)
);

CREATE TABLE `tblTopology` (
  `ID` INT NOT NULL AUTO_INCREMENT,
  `SourceId` INT DEFAULT 0,
  `TargetId` INT DEFAULT 0,
  `ShuntId` INT DEFAULT 0,
  `SourcePositionId` INT DEFAULT 0,
  `TargetPositionId` INT DEFAULT 0,
  PRIMARY KEY (`ID`)
);

CREATE TABLE `tblTopologyType` (
  `ID` INT NOT NULL,
  `TopologyName` VARCHAR(255),
  `Picture` VARCHAR(255),
  PRIMARY KEY (`ID`)
);

CREATE TABLE `tblSqlQuery` (
  `MClass` INT NOT NULL,
  `MNo` INT NOT NULL,
  `Short` VARCHAR(255),
  `Description` VARCHAR(255),
  `SqlString` LONGTEXT,
  `AnswerParameterList` INT DEFAULT 0,
  `QueryParameterList` INT DEFAULT 0,
  `MaxRecords` INT DEFAULT 0,
  PRIMARY KEY (`MClass`, `MNo`)
);

CREATE TABLE `tblSqlQueryParameter` (
  `ParameterId` INT NOT NULL,
  `ParameterListId` INT NOT NULL,
  `ParameterName` VARCHAR(255),
  `Type` INT DEFAULT 0,
  `StringLength` INT DEFAULT 0,
  `CoDeSysV3_Address` INT DEFAULT 0,
  `Step7_Address` INT DEFAULT 0,
  PRIMARY KEY (`ParameterListId`, `ParameterId`)
);

CREATE TABLE `tblSqlQueryParameterList` (
  `ParameterListId` INT NOT NULL,
  `ParameterListName` VARCHAR(255),
  PRIMARY KEY (`ParameterListId`)
);

CREATE TABLE `tblDataType` (
  `ID` INT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`ID`)
);

CREATE TABLE `tblMClassType` (
  `MClass` INT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`MClass`)
);

CREATE TABLE `tblAutomaticOrder` (
  `ID` INT NOT NULL,
  `ResourceID` INT DEFAULT 0,
  `PNo` INT DEFAULT 0,
  `LowLimit` INT DEFAULT 0,
  `HighLimit` INT DEFAULT 0,
  `MClass` INT DEFAULT 0,
  `MNo` INT DEFAULT 0,
  `WPNo` INT DEFAULT 0,
  `BufNo` INT DEFAULT 0,
  `Active` BIT(1) NOT NULL DEFAULT b'0',
  `Description` VARCHAR(255),
  `NoONo` BIT(1) NOT NULL DEFAULT b'0',
  `AutoOrderType` INT DEFAULT 0,
  `ResourceIdSend` INT DEFAULT 0,
  `PNoChk` INT DEFAULT 0,
  `Dispo` BIT(1) NOT NULL DEFAULT b'0',
  PRIMARY KEY (`ID`)
);

CREATE TABLE `tblAutoOrderType` (
  `ID` INT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`ID`)
);

CREATE TABLE `tblMachineReport` (
  `ResourceID` INT DEFAULT 0,
  `TimeStamp` DATETIME,
  `AutomaticMode` BIT(1) NOT NULL DEFAULT b'0',
  `ManualMode` BIT(1) NOT NULL DEFAULT b'0',
  `Busy` BIT(1) NOT NULL DEFAULT b'0',
  `Reset` BIT(1) NOT NULL DEFAULT b'0',
  `ErrorL0` BIT(1) NOT NULL DEFAULT b'0',
  `ErrorL1` BIT(1) NOT NULL DEFAULT b'0',
  `ErrorL2` BIT(1) NOT NULL DEFAULT b'0',
  `ID` INT NOT NULL AUTO_INCREMENT,
  PRIMARY KEY (`ID`)
);

CREATE TABLE `tblPartsReport` (
  `ID` INT NOT NULL AUTO_INCREMENT,
  `ResourceID` INT DEFAULT 0,
  `TimeStamp` DATETIME,
  `PNo` INT DEFAULT 0,
  `ErrorID` INT DEFAULT 0,
  PRIMARY KEY (`ID`)
);

CREATE TABLE `tblStates` (
  `State` INT NOT NULL,
  `Short` VARCHAR(255),
  PRIMARY KEY (`State`)
);

CREATE TABLE `tblUserControl` (
  `UserLevel` INT NOT NULL,
  `RoleName` VARCHAR(255),
  PRIMARY KEY (`UserLevel`)
);

CREATE TABLE `tblErrorCodes` (
  `ErrorID` INT NOT NULL,
  `Short` VARCHAR(255),
  PRIMARY KEY (`ErrorID`)
);

CREATE TABLE `tblChartDef` (
  `ChartNo` INT NOT NULL,
  `Description` VARCHAR(255),
  `OpNo` INT DEFAULT 0,
  `Parameter` INT DEFAULT 0,
  `UpperLimit` INT DEFAULT 0,
  `LowerLimit` INT DEFAULT 0,
  `Default` INT DEFAULT 0,
  PRIMARY KEY (`ChartNo`)
);

-- The saved queries the order lists read (ShowActualOrders, ShowPlanedOrders).
CREATE VIEW `qrOrder` AS
  SELECT tblOrder.*, tblCustomer.Company
  FROM tblOrder LEFT JOIN tblCustomer ON tblOrder.CNo = tblCustomer.CNo;

CREATE VIEW `qrOrderPos` AS
  SELECT tblStates.Short AS StateShort, tblOperation.Description AS OpNoDesc, tblResource.ResourceName,
         tblParts.Description AS PNoDesc, tblWorkPlanDef.Short AS WPNoDesc, tblOrderPos.*
  FROM tblOrderPos
    LEFT JOIN tblStates ON tblOrderPos.State = tblStates.State
    LEFT JOIN tblOperation ON tblOrderPos.OpNo = tblOperation.OpNo
    LEFT JOIN tblResource ON tblOrderPos.ResourceID = tblResource.ResourceID
    LEFT JOIN tblParts ON tblOrderPos.PNo = tblParts.PNo
    LEFT JOIN tblWorkPlanDef ON tblOrderPos.WPNo = tblWorkPlanDef.WPNo;
