-- Schema of the MES4 database (DSN ZalleviaMES) for MariaDB, loaded by stubs/AccessDb/start.sh.
-- Tables and columns as the code of 011_MES4 and 001_CalculateWorkingtime uses them; a primary key on each
-- (the table editor saves through OdbcCommandBuilder); Yes/No columns are BIT(1) so they arrive as Boolean.

CREATE TABLE `tblOrder` (
  `ONo` INT NOT NULL,
  `PlanedStart` DATETIME,
  `PlanedEnd` DATETIME,
  `Start` DATETIME,
  `End` DATETIME,
  `CNo` INT,
  `State` SMALLINT,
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
  `WPNo` INT,
  `StepNo` SMALLINT,
  `MainOPos` INT,
  `State` SMALLINT,
  `ResourceID` SMALLINT,
  `OpNo` SMALLINT,
  `WONo` INT,
  `PNo` INT,
  `Error` BIT(1) NOT NULL DEFAULT b'0',
  `subOrderBlocked` BIT(1) NOT NULL DEFAULT b'0',
  PRIMARY KEY (`ONo`, `OPos`)
);

CREATE TABLE `tblFinOrderPos` LIKE `tblOrderPos`;

CREATE TABLE `tblStep` (
  `WPNo` INT,
  `StepNo` SMALLINT NOT NULL,
  `ONo` INT NOT NULL,
  `OPos` INT NOT NULL,
  `Description` VARCHAR(255),
  `OpNo` SMALLINT,
  `NextStepNo` SMALLINT,
  `FirstStep` BIT(1) NOT NULL DEFAULT b'0',
  `ErrorStepNo` SMALLINT,
  `NewPNo` INT,
  `PlanedStart` DATETIME,
  `PlanedEnd` DATETIME,
  `Start` DATETIME,
  `End` DATETIME,
  `OpNoType` SMALLINT,
  `ResourceID` SMALLINT,
  `TransportTime` INT,
  `ErrorStep` BIT(1) NOT NULL DEFAULT b'0',
  `ElectricEnergyCalc` DOUBLE,
  `CompressedAirCalc` DOUBLE,
  PRIMARY KEY (`ONo`, `OPos`, `StepNo`)
);

CREATE TABLE `tblFinStep` LIKE `tblStep`;
ALTER TABLE `tblFinStep` ADD `ElectricEnergyReal` DOUBLE, ADD `CompressedAirReal` DOUBLE, ADD `FID` INT;

CREATE TABLE `tblStepParameter` (
  `WPNo` INT,
  `StepNo` SMALLINT NOT NULL,
  `ONo` INT NOT NULL,
  `OPos` INT NOT NULL,
  `ParameterNo` SMALLINT NOT NULL,
  `Parameter` INT,
  PRIMARY KEY (`ONo`, `OPos`, `StepNo`, `ParameterNo`)
);

CREATE TABLE `tblFinStepParameter` LIKE `tblStepParameter`;

CREATE TABLE `tblStepDef` (
  `WPNo` INT NOT NULL,
  `StepNo` SMALLINT NOT NULL,
  `Description` VARCHAR(255),
  `OpNo` SMALLINT,
  `NextStepNo` SMALLINT,
  `FirstStep` BIT(1) NOT NULL DEFAULT b'0',
  `ErrorStepNo` SMALLINT,
  `NewPNo` INT,
  `OpNoType` SMALLINT,
  `ResourceID` SMALLINT,
  `TransportTime` SMALLINT,
  `ErrorStep` BIT(1) NOT NULL DEFAULT b'0',
  `SqlWrite` LONGTEXT,
  `WorkingTimeCalc` INT,
  PRIMARY KEY (`WPNo`, `StepNo`)
);

CREATE TABLE `tblStepParameterDef` (
  `WPNo` INT NOT NULL,
  `StepNo` SMALLINT NOT NULL,
  `ParameterNo` SMALLINT NOT NULL,
  `Parameter` INT,
  `ParameterType` SMALLINT,
  `QueryChooseParameter` LONGTEXT,
  PRIMARY KEY (`WPNo`, `StepNo`, `ParameterNo`)
);

CREATE TABLE `tblWorkPlanDef` (
  `WPNo` INT NOT NULL,
  `Description` VARCHAR(255),
  `Type` SMALLINT,
  `Short` VARCHAR(255),
  `PictureNo` INT,
  `PNo` INT,
  PRIMARY KEY (`WPNo`)
);

CREATE TABLE `tblWorkPlanType` (
  `Type` SMALLINT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`Type`)
);

CREATE TABLE `tblParts` (
  `PNo` INT NOT NULL,
  `Type` SMALLINT,
  `Description` VARCHAR(255),
  `Picture` VARCHAR(255),
  `WPNo` INT,
  `BasePallet` INT,
  `MrpType` SMALLINT,
  `SafetyStock` INT,
  `LotSize` INT,
  PRIMARY KEY (`PNo`)
);

CREATE TABLE `tblPartsType` (
  `Type` SMALLINT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`Type`)
);

CREATE TABLE `tblMrpType` (
  `ID` SMALLINT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`ID`)
);

CREATE TABLE `tblPNoGroup` (
  `Id` INT NOT NULL,
  `PNo` INT NOT NULL,
  PRIMARY KEY (`Id`, `PNo`)
);

CREATE TABLE `tblPNoGroupDef` (
  `Id` INT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`Id`)
);

CREATE TABLE `tblBuffer` (
  `ResourceId` SMALLINT NOT NULL,
  `BufNo` SMALLINT NOT NULL,
  `Description` VARCHAR(255),
  `Type` SMALLINT,
  `BeltNo` SMALLINT,
  PRIMARY KEY (`ResourceId`, `BufNo`)
);

CREATE TABLE `tblBufferType` (
  `Type` SMALLINT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`Type`)
);

CREATE TABLE `tblBufferPos` (
  `ResourceId` SMALLINT NOT NULL,
  `BufNo` SMALLINT NOT NULL,
  `BufPos` SMALLINT NOT NULL,
  `PNo` INT,
  `ONo` INT,
  `OPos` INT,
  `PalletID` INT,
  `BoxID` INT,
  `TimeStamp` DATETIME,
  `Type` SMALLINT,
  `Zone` INT,
  `PNoGroup` INT,
  `Booked` BIT(1) NOT NULL DEFAULT b'0',
  PRIMARY KEY (`ResourceId`, `BufNo`, `BufPos`)
);

CREATE TABLE `tblBookedBufMsg` (
  `resResource` SMALLINT NOT NULL,
  `ResourceId` SMALLINT NOT NULL,
  `BufNo` SMALLINT NOT NULL,
  `BufPos` SMALLINT NOT NULL,
  `EventPos` SMALLINT,
  PRIMARY KEY (`resResource`, `ResourceId`, `BufNo`, `BufPos`)
);

CREATE TABLE `tblBox` (
  `BoxPNo` INT NOT NULL,
  `BoxID` INT NOT NULL,
  `ONo` INT,
  `OPos` INT,
  `Full` BIT(1) NOT NULL DEFAULT b'0',
  PRIMARY KEY (`BoxPNo`, `BoxID`)
);

CREATE TABLE `tblBoxDef` (
  `BoxPNo` INT NOT NULL,
  `Count` INT,
  `PosCount` INT,
  PRIMARY KEY (`BoxPNo`)
);

CREATE TABLE `tblBoxPos` (
  `BoxPos` INT NOT NULL,
  `BoxPNo` INT NOT NULL,
  `BoxID` INT NOT NULL,
  `ONo` INT,
  `OPos` INT,
  `PNo` INT,
  `PNoGroup` INT,
  PRIMARY KEY (`BoxPNo`, `BoxID`, `BoxPos`)
);

CREATE TABLE `tblCarrier` (
  `CarrierTypeID` INT NOT NULL,
  `CarrierID` INT NOT NULL,
  `ONo` INT,
  `OPos` INT,
  `PNo` INT,
  `PNoGroup` INT,
  PRIMARY KEY (`CarrierTypeID`, `CarrierID`)
);

CREATE TABLE `tblCarrierDef` (
  `CarrierTypeID` INT NOT NULL,
  `PNo` INT,
  `Count` INT,
  `PosCount` INT,
  PRIMARY KEY (`CarrierTypeID`)
);

CREATE TABLE `tblPallet` (
  `PalletPNo` INT NOT NULL,
  `PalletID` INT NOT NULL,
  `ONo` INT,
  `OPos` INT,
  `PNo` INT,
  PRIMARY KEY (`PalletPNo`, `PalletID`)
);

CREATE TABLE `tblPalletDef` (
  `PalletPNo` INT NOT NULL,
  `Count` INT,
  `PosCount` INT,
  PRIMARY KEY (`PalletPNo`)
);

CREATE TABLE `tblPalletPos` (
  `PalletPos` INT NOT NULL,
  `PalletPNo` INT NOT NULL,
  `PalletID` INT NOT NULL,
  `ONo` INT,
  `OPos` INT,
  `PNo` INT,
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
  `ResourceID` SMALLINT NOT NULL,
  `ResourceName` VARCHAR(255),
  `Description` VARCHAR(255),
  `PlcType` SMALLINT,
  `IP` VARCHAR(255),
  `Picture` VARCHAR(255),
  `ParallelProcessing` BIT(1) NOT NULL DEFAULT b'0',
  `WebPage` VARCHAR(255),
  `DefaultBrowser` BIT(1) NOT NULL DEFAULT b'0',
  `TopologyType` SMALLINT,
  PRIMARY KEY (`ResourceID`)
);

CREATE TABLE `tblResourceOperation` (
  `ResourceID` SMALLINT NOT NULL,
  `OpNo` SMALLINT NOT NULL,
  `WorkingTime` INT,
  `OffsetTime` INT,
  `ElectricEnergy` DOUBLE,
  `CompressedAir` DOUBLE,
  PRIMARY KEY (`ResourceID`, `OpNo`)
);

CREATE TABLE `tblOperation` (
  `OpNo` SMALLINT NOT NULL,
  `Description` VARCHAR(255),
  `Type` SMALLINT,
  `Short` VARCHAR(255),
  PRIMARY KEY (`OpNo`)
);

CREATE TABLE `tblOperationParameter` (
  `OpNo` SMALLINT NOT NULL,
  `ParameterNo` SMALLINT NOT NULL,
  `Description` VARCHAR(255),
  `DataType` SMALLINT,
  `LowLimit` INT,
  `HighLimit` INT,
  `ParameterType` SMALLINT,
  `Parameter` INT,
  `QuerryChooseParameter` LONGTEXT,
  `ValueType` SMALLINT,
  `StringLength` SMALLINT,
  PRIMARY KEY (`OpNo`, `ParameterNo`)
);

CREATE TABLE `tblParameterTypes` (
  `Type` SMALLINT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`Type`)
);

CREATE TABLE `tblParameterValueTypes` (
  `Type` SMALLINT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`Type`)
);

CREATE TABLE `tblPlcType` (
  `Type` SMALLINT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`Type`)
);

CREATE TABLE `tblTopology` (
  `ID` INT NOT NULL AUTO_INCREMENT,
  `SourceId` SMALLINT,
  `TargetId` SMALLINT,
  `ShuntId` SMALLINT,
  `SourcePositionId` SMALLINT,
  `TargetPositionId` SMALLINT,
  PRIMARY KEY (`ID`)
);

CREATE TABLE `tblTopologyType` (
  `ID` SMALLINT NOT NULL,
  `TopologyName` VARCHAR(255),
  PRIMARY KEY (`ID`)
);

CREATE TABLE `tblSqlQuery` (
  `MClass` SMALLINT NOT NULL,
  `MNo` SMALLINT NOT NULL,
  `Short` VARCHAR(255),
  `Description` VARCHAR(255),
  `SqlString` LONGTEXT,
  `AnswerParameterList` INT,
  `QueryParameterList` INT,
  `MaxRecords` INT,
  PRIMARY KEY (`MClass`, `MNo`)
);

CREATE TABLE `tblSqlQueryParameter` (
  `ParameterId` INT NOT NULL,
  `ParameterListId` INT NOT NULL,
  `ParameterName` VARCHAR(255),
  `Type` SMALLINT,
  `StringLength` SMALLINT,
  `CoDeSysV3_Address` INT,
  `Step7_Address` INT,
  PRIMARY KEY (`ParameterListId`, `ParameterId`)
);

CREATE TABLE `tblSqlQueryParameterList` (
  `ParameterListId` INT NOT NULL,
  `ParameterListName` VARCHAR(255),
  PRIMARY KEY (`ParameterListId`)
);

CREATE TABLE `tblDataType` (
  `ID` SMALLINT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`ID`)
);

CREATE TABLE `tblMClassType` (
  `MClass` SMALLINT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`MClass`)
);

CREATE TABLE `tblAutomaticOrder` (
  `ID` INT NOT NULL,
  `ResourceID` SMALLINT,
  `PNo` INT,
  `LowLimit` INT,
  `HighLimit` INT,
  `MClass` SMALLINT,
  `MNo` SMALLINT,
  `WPNo` INT,
  `BufNo` SMALLINT,
  `Active` BIT(1) NOT NULL DEFAULT b'0',
  `Description` VARCHAR(255),
  `NoONo` BIT(1) NOT NULL DEFAULT b'0',
  `AutoOrderType` SMALLINT,
  `ResourceIdSend` SMALLINT,
  `PNoChk` INT,
  `Dispo` BIT(1) NOT NULL DEFAULT b'0',
  PRIMARY KEY (`ID`)
);

CREATE TABLE `tblAutoOrderType` (
  `ID` SMALLINT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`ID`)
);

CREATE TABLE `tblMachineReport` (
  `ResourceID` SMALLINT,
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
  `ResourceID` SMALLINT,
  `TimeStamp` DATETIME,
  `PNo` INT,
  `ErrorID` SMALLINT,
  PRIMARY KEY (`ID`)
);

CREATE TABLE `tblStates` (
  `State` SMALLINT NOT NULL,
  `Short` VARCHAR(255),
  PRIMARY KEY (`State`)
);

CREATE TABLE `tblUserControl` (
  `UserLevel` SMALLINT NOT NULL,
  `RoleName` VARCHAR(255),
  PRIMARY KEY (`UserLevel`)
);

CREATE TABLE `tblErrorCodes` (
  `ErrorID` SMALLINT NOT NULL,
  `Short` VARCHAR(255),
  PRIMARY KEY (`ErrorID`)
);

CREATE TABLE `tblChartDef` (
  `ChartNo` INT NOT NULL,
  `Description` VARCHAR(255),
  `OpNo` SMALLINT,
  `Parameter` SMALLINT,
  `UpperLimit` SMALLINT,
  `LowerLimit` SMALLINT,
  `Default` SMALLINT,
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
