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
  `State` INT,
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
  `StepNo` INT,
  `MainOPos` INT,
  `State` INT,
  `ResourceID` INT,
  `OpNo` INT,
  `WONo` INT,
  `PNo` INT,
  `Error` BIT(1) NOT NULL DEFAULT b'0',
  `subOrderBlocked` BIT(1) NOT NULL DEFAULT b'0',
  PRIMARY KEY (`ONo`, `OPos`)
);

CREATE TABLE `tblFinOrderPos` LIKE `tblOrderPos`;

CREATE TABLE `tblStep` (
  `WPNo` INT,
  `StepNo` INT NOT NULL,
  `ONo` INT NOT NULL,
  `OPos` INT NOT NULL,
  `Description` VARCHAR(255),
  `OpNo` INT,
  `NextStepNo` INT,
  `FirstStep` BIT(1) NOT NULL DEFAULT b'0',
  `ErrorStepNo` INT,
  `NewPNo` INT,
  `PlanedStart` DATETIME,
  `PlanedEnd` DATETIME,
  `Start` DATETIME,
  `End` DATETIME,
  `OpNoType` INT,
  `ResourceID` INT,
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
  `StepNo` INT NOT NULL,
  `ONo` INT NOT NULL,
  `OPos` INT NOT NULL,
  `ParameterNo` INT NOT NULL,
  `Parameter` INT,
  PRIMARY KEY (`ONo`, `OPos`, `StepNo`, `ParameterNo`)
);

CREATE TABLE `tblFinStepParameter` LIKE `tblStepParameter`;

CREATE TABLE `tblStepDef` (
  `WPNo` INT NOT NULL,
  `StepNo` INT NOT NULL,
  `Description` VARCHAR(255),
  `OpNo` INT,
  `NextStepNo` INT,
  `FirstStep` BIT(1) NOT NULL DEFAULT b'0',
  `ErrorStepNo` INT,
  `NewPNo` INT,
  `OpNoType` INT,
  `ResourceID` INT,
  `TransportTime` INT,
  `ErrorStep` BIT(1) NOT NULL DEFAULT b'0',
  `SqlWrite` LONGTEXT,
  `WorkingTimeCalc` INT,
  PRIMARY KEY (`WPNo`, `StepNo`)
);

CREATE TABLE `tblStepParameterDef` (
  `WPNo` INT NOT NULL,
  `StepNo` INT NOT NULL,
  `ParameterNo` INT NOT NULL,
  `Parameter` INT,
  `ParameterType` INT,
  `QueryChooseParameter` LONGTEXT,
  PRIMARY KEY (`WPNo`, `StepNo`, `ParameterNo`)
);

CREATE TABLE `tblWorkPlanDef` (
  `WPNo` INT NOT NULL,
  `Description` VARCHAR(255),
  `Type` INT,
  `Short` VARCHAR(255),
  `PictureNo` INT,
  `PNo` INT,
  PRIMARY KEY (`WPNo`)
);

CREATE TABLE `tblWorkPlanType` (
  `Type` INT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`Type`)
);

CREATE TABLE `tblParts` (
  `PNo` INT NOT NULL,
  `Type` INT,
  `Description` VARCHAR(255),
  `Picture` VARCHAR(255),
  `WPNo` INT,
  `BasePallet` INT,
  `MrpType` INT,
  `SafetyStock` INT,
  `LotSize` INT,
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
  `ResourceId` INT NOT NULL,
  `BufNo` INT NOT NULL,
  `Description` VARCHAR(255),
  `Type` INT,
  `BeltNo` INT,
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
  `PNo` INT,
  `ONo` INT,
  `OPos` INT,
  `PalletID` INT,
  `BoxID` INT,
  `TimeStamp` DATETIME,
  `Type` INT,
  `Zone` INT,
  `PNoGroup` INT,
  `Booked` BIT(1) NOT NULL DEFAULT b'0',
  PRIMARY KEY (`ResourceId`, `BufNo`, `BufPos`)
);

CREATE TABLE `tblBookedBufMsg` (
  `resResource` INT NOT NULL,
  `ResourceId` INT NOT NULL,
  `BufNo` INT NOT NULL,
  `BufPos` INT NOT NULL,
  `EventPos` INT,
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
  `ResourceID` INT NOT NULL,
  `ResourceName` VARCHAR(255),
  `Description` VARCHAR(255),
  `PlcType` INT,
  `IP` VARCHAR(255),
  `Picture` VARCHAR(255),
  `ParallelProcessing` BIT(1) NOT NULL DEFAULT b'0',
  `WebPage` VARCHAR(255),
  `DefaultBrowser` BIT(1) NOT NULL DEFAULT b'0',
  `TopologyType` INT,
  PRIMARY KEY (`ResourceID`)
);

CREATE TABLE `tblResourceOperation` (
  `ResourceID` INT NOT NULL,
  `OpNo` INT NOT NULL,
  `WorkingTime` INT,
  `OffsetTime` INT,
  `ElectricEnergy` DOUBLE,
  `CompressedAir` DOUBLE,
  PRIMARY KEY (`ResourceID`, `OpNo`)
);

CREATE TABLE `tblOperation` (
  `OpNo` INT NOT NULL,
  `Description` VARCHAR(255),
  `Type` INT,
  `Short` VARCHAR(255),
  PRIMARY KEY (`OpNo`)
);

CREATE TABLE `tblOperationParameter` (
  `OpNo` INT NOT NULL,
  `ParameterNo` INT NOT NULL,
  `Description` VARCHAR(255),
  `DataType` INT,
  `LowLimit` INT,
  `HighLimit` INT,
  `ParameterType` INT,
  `Parameter` INT,
  `QuerryChooseParameter` LONGTEXT,
  `ValueType` INT,
  `StringLength` INT,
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
  `SourceId` INT,
  `TargetId` INT,
  `ShuntId` INT,
  `SourcePositionId` INT,
  `TargetPositionId` INT,
  PRIMARY KEY (`ID`)
);

CREATE TABLE `tblTopologyType` (
  `ID` INT NOT NULL,
  `TopologyName` VARCHAR(255),
  PRIMARY KEY (`ID`)
);

CREATE TABLE `tblSqlQuery` (
  `MClass` INT NOT NULL,
  `MNo` INT NOT NULL,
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
  `Type` INT,
  `StringLength` INT,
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
  `ResourceID` INT,
  `PNo` INT,
  `LowLimit` INT,
  `HighLimit` INT,
  `MClass` INT,
  `MNo` INT,
  `WPNo` INT,
  `BufNo` INT,
  `Active` BIT(1) NOT NULL DEFAULT b'0',
  `Description` VARCHAR(255),
  `NoONo` BIT(1) NOT NULL DEFAULT b'0',
  `AutoOrderType` INT,
  `ResourceIdSend` INT,
  `PNoChk` INT,
  `Dispo` BIT(1) NOT NULL DEFAULT b'0',
  PRIMARY KEY (`ID`)
);

CREATE TABLE `tblAutoOrderType` (
  `ID` INT NOT NULL,
  `Description` VARCHAR(255),
  PRIMARY KEY (`ID`)
);

CREATE TABLE `tblMachineReport` (
  `ResourceID` INT,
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
  `ResourceID` INT,
  `TimeStamp` DATETIME,
  `PNo` INT,
  `ErrorID` INT,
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
  `OpNo` INT,
  `Parameter` INT,
  `UpperLimit` INT,
  `LowerLimit` INT,
  `Default` INT,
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
