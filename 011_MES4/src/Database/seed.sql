-- Seed data of the MES4 database (DSN ZalleviaMES), loaded after schema.sql by stubs/AccessDb/start.sh:
-- the plainest rows each job of 011_MES4 and 001_CalculateWorkingtime needs to have something to work on.

-- Work plan 1 (steps 10 -> 20 -> 30) and two finished orders on it (001_CalculateWorkingtime). Finished orders are
-- numbered below MES4's own order numbers (Configuration\Config.xml, minONo 1000 to maxONo 9999).
INSERT INTO tblStepDef (WPNo, StepNo, Description, OpNo, NextStepNo, FirstStep, ErrorStepNo, NewPNo, OpNoType, ResourceID, TransportTime, ErrorStep, SqlWrite, WorkingTimeCalc) VALUES
  (1, 10, 'Feed part', 210, 20, 1, 0, 0, 1, 1, 0, 0, NULL, NULL),
  (1, 20, 'Drill', 510, 30, 0, 0, 0, 1, 2, 0, 0, NULL, NULL),
  (1, 30, 'Store part', 211, 0, 0, 0, 0, 1, 1, 0, 0, NULL, NULL);

INSERT INTO tblFinStep (WPNo, StepNo, ONo, OPos, Description, OpNo, NextStepNo, FirstStep, ErrorStepNo, NewPNo, PlanedStart, PlanedEnd, `Start`, `End`, OpNoType, ResourceID, TransportTime, ErrorStep) VALUES
  (1, 10, 901, 1, 'Feed part', 210, 20, 1, 0, 0, '2024-01-15 08:00:00', '2024-01-15 08:01:00', '2024-01-15 08:00:00', '2024-01-15 08:01:00', 1, 1, NULL, 0),
  (1, 20, 901, 1, 'Drill', 510, 30, 0, 0, 0, '2024-01-15 08:01:30', '2024-01-15 08:03:30', '2024-01-15 08:01:30', '2024-01-15 08:03:30', 1, 2, NULL, 0),
  (1, 30, 901, 1, 'Store part', 211, 0, 0, 0, 0, '2024-01-15 08:04:30', '2024-01-15 08:05:00', '2024-01-15 08:04:30', '2024-01-15 08:05:00', 1, 1, NULL, 0),
  (1, 10, 902, 1, 'Feed part', 210, 20, 1, 0, 0, '2024-01-15 09:00:00', '2024-01-15 09:01:20', '2024-01-15 09:00:00', '2024-01-15 09:01:20', 1, 1, NULL, 0),
  (1, 20, 902, 1, 'Drill', 510, 30, 0, 0, 0, '2024-01-15 09:01:40', '2024-01-15 09:03:20', '2024-01-15 09:01:40', '2024-01-15 09:03:20', 1, 2, NULL, 0),
  (1, 30, 902, 1, 'Store part', 211, 0, 0, 0, 0, '2024-01-15 09:04:00', '2024-01-15 09:04:50', '2024-01-15 09:04:00', '2024-01-15 09:04:50', 1, 1, NULL, 0);

-- User roles (Main: status bar; Options: levels below 3 can be chosen).
INSERT INTO tblUserControl (UserLevel, RoleName) VALUES (0, 'Operator'), (1, 'Planner'), (2, 'Service'), (3, 'Administrator');

-- States and type tables.
INSERT INTO tblStates (State, Short) VALUES (0, 'new'), (1, 'planned'), (10, 'started'), (90, 'blocked'), (99, 'error'), (100, 'finished');
INSERT INTO tblErrorCodes (ErrorID, Short) VALUES (0, 'OK'), (1, 'Part missing'), (2, 'Quality check failed');
INSERT INTO tblPartsType (Type, Description) VALUES (0, 'Raw material'), (3, 'Finished part'), (9, 'Box'), (10, 'Carrier'), (11, 'Pallet'), (99, 'Other');
INSERT INTO tblMrpType (ID, Description) VALUES (0, 'None'), (1, 'Safety stock'), (2, 'Production'), (3, 'Purchase');
INSERT INTO tblWorkPlanType (Type, Description) VALUES (1, 'Production order'), (2, 'Customer order'), (3, 'Delivery order');
INSERT INTO tblBufferType (Type, Description) VALUES (1, 'storage'), (2, 'fifo'), (3, 'stack'), (10, 'to AGV'), (11, 'from AGV'), (12, 'from to AGV');
INSERT INTO tblPlcType (Type, Description) VALUES (1, 'CODESYS V3'), (2, 'S7');
INSERT INTO tblTopologyType (ID, TopologyName, Picture) VALUES (0, 'none', 'Pictures/Default/Empty.png'),
  (1, 'P1: J1', 'Pictures/Default/Empty.png'), (2, 'P1, P2', 'Pictures/Default/Empty.png'), (3, 'P1, P2: J1-2', 'Pictures/Default/Empty.png'),
  (4, 'P1: J1-6', 'Pictures/Default/Empty.png'), (5, 'P1: J1-2', 'Pictures/Default/Empty.png'), (6, 'P1: J1-3', 'Pictures/Default/Empty.png');
INSERT INTO tblParameterTypes (Type, Description) VALUES (1, 'Fixed'), (2, 'Changeable'), (3, 'Automatic');
INSERT INTO tblParameterValueTypes (Type, Description) VALUES (1, 'Number'), (2, 'Text');
INSERT INTO tblDataType (ID, Description) VALUES (1, 'Int16'), (2, 'Int32'), (3, 'String');
INSERT INTO tblMClassType (MClass, Description) VALUES (2, 'Part report'), (10, 'Resource report'), (11, 'Resource state'), (100, 'Resource'), (101, 'Order step'), (110, 'Shunt'), (151, 'Buffer'), (200, 'Topology');
INSERT INTO tblAutoOrderType (ID, Description) VALUES (1, 'Stock level'), (2, 'Request');

-- Customers. Customer 0 stands for none (production orders have it).
INSERT INTO tblCustomer (CNo, FirstName, LastName, Address, Phone, `E-Mail`, Company) VALUES
  (0, '', '', '', '', '', 'none'),
  (1, 'Anna', 'Berger', 'Main Street 1', '0100 1000', 'anna.berger@example.org', 'Berger Tools'),
  (2, 'Ben', 'Kraus', 'Station Road 5', '0100 2000', 'ben.kraus@example.org', 'Kraus Metal');

-- Resources with their operations, buffers and buffer positions; topology (position 1, junction 1 of type 1).
-- Resource 0 and operation 0 stand for none (a finished position has them).
INSERT INTO tblResource (ResourceID, ResourceName, Description, PlcType, IP, Picture, ParallelProcessing, WebPage, DefaultBrowser, TopologyType) VALUES
  (0, 'none', 'No resource (finished positions, no target)', 1, '', 'Pictures/Default/Empty.png', 0, '', 0, 0),
  (1, 'Store', 'High-bay store', 1, '127.0.0.1', 'Pictures/Default/Empty.png', 0, '', 0, 1),
  (2, 'Drilling', 'Drilling station', 1, '127.0.0.1', 'Pictures/Default/Empty.png', 0, '', 0, 1);
INSERT INTO tblOperation (OpNo, Description, Type, Short) VALUES
  (0, 'No operation', 0, 'none'), (210, 'Release part from store', 1, 'Release'), (211, 'Store part', 1, 'Store'), (510, 'Drill', 1, 'Drill'), (1010, 'Injection', 5, 'Inject');
INSERT INTO tblOperationParameter (OpNo, ParameterNo, Description, DataType, LowLimit, HighLimit, ParameterType, Parameter, QuerryChooseParameter, ValueType, StringLength) VALUES
  (510, 1, 'Depth', 2, 1, 50, 2, 10, NULL, 1, 0);
INSERT INTO tblResourceOperation (ResourceID, OpNo, WorkingTime, OffsetTime, ElectricEnergy, CompressedAir) VALUES
  (1, 210, 60, 5, 0.1, 0.5), (1, 211, 30, 5, 0.1, 0.5), (2, 510, 120, 10, 0.8, 0.2);
INSERT INTO tblBuffer (ResourceId, BufNo, Description, Type, BeltNo) VALUES (1, 1, 'Store shelf', 1, 0), (2, 1, 'Drilling input', 2, 0);
INSERT INTO tblBufferPos (ResourceId, BufNo, BufPos, PNo, ONo, OPos, PalletID, BoxID, `TimeStamp`, Type, Zone, PNoGroup, Booked) VALUES
  (1, 1, 1, 1, 0, 0, 0, 0, '2024-01-15 07:00:00', 0, 1, 1, 0),
  (1, 1, 2, 1, 0, 0, 0, 0, '2024-01-15 07:00:00', 0, 1, 1, 0),
  (1, 1, 3, 0, 0, 0, 0, 0, NULL, 0, 1, 1, 0),
  (2, 1, 1, 0, 0, 0, 0, 0, NULL, 0, 0, 0, 0);
INSERT INTO tblTopology (SourceId, TargetId, ShuntId, SourcePositionId, TargetPositionId) VALUES (1, 2, 1, 1, 1), (2, 1, 1, 1, 1);

-- Parts, part groups, utilities (box, carrier, pallet; their positions in no group take any part).
INSERT INTO tblParts (PNo, Type, Description, Picture, WPNo, BasePallet, MrpType, SafetyStock, LotSize) VALUES
  (0, 0, 'No part', '', 0, 0, 0, 0, 0),
  (1, 0, 'Housing blank', '', 0, 0, 1, 2, 1),
  (10, 3, 'Housing drilled', '', 1, 0, 0, 0, 1),
  (11, 3, 'Housing cover', '', 4, 0, 2, 2, 1),
  (20, 3, 'Housing drilled to order', '', 2, 0, 0, 0, 1),
  (90, 11, 'Pallet', 'Pictures/Default/Empty.png', 0, 0, 0, 0, 1),
  (91, 9, 'Box', 'Pictures/Default/Empty.png', 0, 0, 0, 0, 1),
  (92, 10, 'Carrier', 'Pictures/Default/Empty.png', 0, 0, 0, 0, 1);
INSERT INTO tblPNoGroupDef (Id, Description) VALUES (1, 'Housings');
INSERT INTO tblPNoGroup (Id, PNo) VALUES (1, 1), (1, 10);
INSERT INTO tblBoxDef (BoxPNo, Count, PosCount) VALUES (91, 1, 4);
INSERT INTO tblBox (BoxPNo, BoxID, ONo, OPos, `Full`) VALUES (91, 1, 0, 0, 0);
INSERT INTO tblBoxPos (BoxPos, BoxPNo, BoxID, ONo, OPos, PNo, PNoGroup) VALUES (1, 91, 1, 0, 0, 0, 0), (2, 91, 1, 0, 0, 0, 0), (3, 91, 1, 0, 0, 0, 0), (4, 91, 1, 0, 0, 0, 0);
INSERT INTO tblCarrierDef (CarrierTypeID, PNo, Count, PosCount) VALUES (92, 92, 1, 1);
INSERT INTO tblCarrier (CarrierTypeID, CarrierID, ONo, OPos, PNo, PNoGroup) VALUES (92, 1, 0, 0, 0, 0);
INSERT INTO tblPalletDef (PalletPNo, Count, PosCount) VALUES (90, 1, 2);
INSERT INTO tblPallet (PalletPNo, PalletID, ONo, OPos, PNo) VALUES (90, 1, 0, 0, 0);
INSERT INTO tblPalletPos (PalletPos, PalletPNo, PalletID, ONo, OPos, PNo) VALUES (1, 90, 1, 0, 0, 0), (2, 90, 1, 0, 0, 0);

-- Work plan 1 (its steps are above) with its changeable drilling depth; a chart of that parameter.
INSERT INTO tblWorkPlanDef (WPNo, Description, Type, Short, PictureNo, PNo) VALUES (1, 'Drill housing', 1, 'Drill', 0, 10);
INSERT INTO tblStepParameterDef (WPNo, StepNo, ParameterNo, Parameter, ParameterType, QueryChooseParameter) VALUES (1, 20, 1, 10, 2, NULL);

-- Work plan 2 (customer orders: the housing drilled to the customer's depth), 3 (delivery of housing blanks
-- into the store, for the cyclic order rule) and 4 (production of housing covers, kept at their safety stock
-- by the disposition).
INSERT INTO tblWorkPlanDef (WPNo, Description, Type, Short, PictureNo, PNo) VALUES
  (2, 'Drill housing to order', 2, 'Drill to order', 0, 20),
  (3, 'Deliver housing blank', 3, 'Deliver', 0, 1),
  (4, 'Make housing cover', 1, 'Cover', 0, 11);
INSERT INTO tblStepDef (WPNo, StepNo, Description, OpNo, NextStepNo, FirstStep, ErrorStepNo, NewPNo, OpNoType, ResourceID, TransportTime, ErrorStep, SqlWrite, WorkingTimeCalc) VALUES
  (2, 10, 'Feed part', 210, 20, 1, 0, 0, 1, 1, 0, 0, NULL, NULL),
  (2, 20, 'Drill', 510, 30, 0, 0, 0, 1, 2, 0, 0, NULL, NULL),
  (2, 30, 'Store part', 211, 0, 0, 0, 0, 1, 1, 0, 0, NULL, NULL),
  (3, 10, 'Store part', 211, 0, 1, 0, 0, 1, 1, 0, 0, NULL, NULL),
  (4, 10, 'Feed part', 210, 20, 1, 0, 0, 1, 1, 0, 0, NULL, NULL),
  (4, 20, 'Drill', 510, 0, 0, 0, 0, 1, 2, 0, 0, NULL, NULL);
INSERT INTO tblStepParameterDef (WPNo, StepNo, ParameterNo, Parameter, ParameterType, QueryChooseParameter) VALUES (2, 20, 1, 10, 2, NULL);
INSERT INTO tblChartDef (ChartNo, Description, OpNo, Parameter, UpperLimit, LowerLimit, `Default`) VALUES (1, 'Drilling depth', 510, 1, 1, 1, 1);
INSERT INTO tblFinStepParameter (WPNo, StepNo, ONo, OPos, ParameterNo, Parameter) VALUES (1, 20, 901, 1, 1, 10), (1, 20, 902, 1, 1, 12);
INSERT INTO tblFinOrder (ONo, PlanedStart, PlanedEnd, `Start`, `End`, CNo, State, Enabled, `Release`) VALUES
  (901, '2024-01-15 08:00:00', '2024-01-15 08:05:00', '2024-01-15 08:00:00', '2024-01-15 08:05:00', 1, 100, 1, '2024-01-15 08:00:00'),
  (902, '2024-01-15 09:00:00', '2024-01-15 09:05:00', '2024-01-15 09:00:00', '2024-01-15 09:04:50', 2, 100, 1, '2024-01-15 09:00:00');
INSERT INTO tblFinOrderPos (ONo, OPos, PlanedStart, PlanedEnd, `Start`, `End`, WPNo, StepNo, MainOPos, State, ResourceID, OpNo, WONo, PNo, `Error`, subOrderBlocked) VALUES
  (901, 1, '2024-01-15 08:00:00', '2024-01-15 08:05:00', '2024-01-15 08:00:00', '2024-01-15 08:05:00', 1, 30, 0, 100, 1, 211, 0, 10, 0, 0),
  (902, 1, '2024-01-15 09:00:00', '2024-01-15 09:05:00', '2024-01-15 09:00:00', '2024-01-15 09:04:50', 1, 30, 0, 100, 1, 211, 0, 10, 0, 0);

-- Automatic orders, switched off (Orders > Generic Orders Active switches them on): one on a telegram from the
-- store, and one for the cyclic generation (MClass 0, MNo 0) that keeps three or more housing blanks in the
-- store or on order and refills to four.
INSERT INTO tblAutomaticOrder (ID, ResourceID, PNo, LowLimit, HighLimit, MClass, MNo, WPNo, BufNo, Active, Description, NoONo, AutoOrderType, ResourceIdSend, PNoChk, Dispo) VALUES
  (1, 1, 1, 1, 3, 101, 1, 3, 1, 0, 'Refill housing blanks', 0, 1, 1, 1, 0),
  (2, 1, 1, 3, 4, 0, 0, 3, 1, 0, 'Keep housing blanks in store', 0, 1, 0, 1, 0);

-- Telegram definitions for the PLC messages (PlcSim sends them, Fifo answers them): the classes the code
-- handles itself (Fifo.SpecialOrder) carry no SQL; class 2 runs its SQL with the header fields (#ResourceID, #PNo; Configuration\HeaderGet.xml)
-- and its data parameters (@ErrorID) replaced by the received values. A query list lays out the data a handler
-- reads after the header, an answer list the data its answer carries (PlcSim fills and shows them; S7 byte order).
INSERT INTO tblSqlQueryParameterList (ParameterListId, ParameterListName) VALUES (0, 'none'), (1, 'Step parameters'), (2, 'Part report'), (3, 'Order number'),
  (4, 'Message text'), (5, 'Resource state'), (6, 'Route'), (7, 'Shunt'), (8, 'Buffer move'), (9, 'AGV transports');
INSERT INTO tblSqlQueryParameter (ParameterId, ParameterListId, ParameterName, Type, StringLength, CoDeSysV3_Address, Step7_Address) VALUES
  (1, 1, 'Parameter1', 2, 0, 0, 0), (2, 1, 'Parameter2', 2, 0, 4, 4),
  (1, 2, '@ErrorID', 1, 0, 0, 0),
  (1, 3, 'OrderNo', 3, 14, 0, 0),
  (1, 4, 'Text', 3, 80, 0, 0),
  (1, 5, 'MESMode', 1, 0, 0, 0), (2, 5, 'AutomaticMode', 1, 0, 2, 2), (3, 5, 'ManualMode', 1, 0, 4, 4), (4, 5, 'Busy', 1, 0, 6, 6), (5, 5, 'Reset', 1, 0, 8, 8),
  (1, 6, 'SourceId', 1, 0, 0, 0), (2, 6, 'SourcePositionId', 1, 0, 2, 2), (3, 6, 'TargetId', 1, 0, 4, 4), (4, 6, 'TargetPositionId', 1, 0, 6, 6),
  (1, 7, 'ShuntId', 1, 0, 0, 0),
  (1, 8, 'SourceResourceId', 1, 0, 0, 0), (2, 8, 'SourceBufNo', 1, 0, 2, 2), (3, 8, 'SourceBufPos', 1, 0, 4, 4),
  (4, 8, 'TargetResourceId', 1, 0, 6, 6), (5, 8, 'TargetBufNo', 1, 0, 8, 8), (6, 8, 'TargetBufPos', 1, 0, 10, 10),
  (1, 9, 'SourceResourceId', 1, 0, 0, 0), (2, 9, 'SourceBufNo', 1, 0, 2, 2), (3, 9, 'SourceBufPos', 1, 0, 4, 4), (4, 9, 'SourceBeltNo', 1, 0, 6, 6),
  (5, 9, 'TargetResourceId', 1, 0, 8, 8), (6, 9, 'TargetBufNo', 1, 0, 10, 10), (7, 9, 'TargetBufPos', 1, 0, 12, 12), (8, 9, 'TargetBeltNo', 1, 0, 14, 14);
INSERT INTO tblSqlQuery (MClass, MNo, Short, Description, SqlString, AnswerParameterList, QueryParameterList, MaxRecords) VALUES
  (2, 1, 'PartReport', 'Report a produced part', 'INSERT INTO tblPartsReport (ResourceID, [TimeStamp], PNo, ErrorID) VALUES (#ResourceID, Now(), #PNo, @ErrorID)', 0, 2, 0),
  (10, 1, 'ResourceReport', 'Report of a resource with its error state', '', 0, 0, 0),
  (10, 10, 'ResourceMessage', 'Text message of a resource to the message log, its level at header byte 68', '', 0, 4, 0),
  (11, 1, 'ResourceState', 'Modes of a resource (#ResourceID: MES, automatic, manual, busy, reset) as its state packets last set them', '', 5, 0, 0),
  (100, 20, 'NextOrder', 'Next order position of a resource from its buffers', '', 1, 0, 0),
  (100, 101, 'NextOrderFreePos', 'Next order position on a buffer whose target position (step parameter 1) is free in the buffer at header byte 68', '', 1, 0, 0),
  (101, 1, 'StepParameters', 'Write step parameters', '', 1, 1, 0),
  (101, 2, 'NewOrder', 'Create an order for a part (#PNo, #WPNo)', '', 0, 0, 0),
  (101, 3, 'NewOrderAt', 'Create an order for a part, dated by its number (yyyyMMddHHmmss)', '', 0, 3, 0),
  (101, 4, 'NewOrderDisabled', 'Create an order for a part (#PNo, #WPNo), not released', '', 0, 0, 0),
  (101, 10, 'StepStart', 'Start of the current step of an order position', '', 0, 0, 0),
  (101, 20, 'StepEnd', 'End of the current step: next step, or the position finished', '', 0, 0, 0),
  (101, 21, 'StepAbort', 'Abort of an order position', '', 0, 0, 0),
  (110, 1, 'Shunt', 'Shunt on the route between two positions (topology)', '', 7, 6, 0),
  (151, 1, 'BufferPut', 'Put a part (#PNo, #ONo, #OPos, #PalletID) at the end of a fifo buffer (#ResourceID, #BufNo)', '', 0, 0, 0),
  (151, 2, 'BufferTake', 'Take the part from a fifo buffer position (#BufPos); the positions behind it move up', '', 0, 0, 0),
  (151, 5, 'BufferMove', 'Move a part from one buffer position to another', '', 0, 8, 0),
  (151, 50, 'PalletLoad', 'Load the sub-positions of an order position (#ONo, #OPos, #PNo > 0) onto pallet #PalletID of part 21, or empty it (all 0)', '', 0, 0, 0),
  (200, 21, 'AgvTransports', 'Transports for the AGV (#MaxRecords): parts waiting at a docking and the free docking of their next resource', '', 9, 0, 0);

-- Chart forms (EfficiencyReport, OEE_Report, MeasuredCharts, ShowFinishedOrders): one hour of the drilling station,
-- 2024-03-04 10:00 to 11:00. Its states (automatic 10:00, busy 10:10, error level 1 10:40, manual and reset 10:50),
-- its part reports (4 good, 1 scrap), finished orders 931-934 of part 13 (work plan 13, apart from work plan 1 that
-- 001 computes) whose drilling steps end in that hour with the depth measured against the limits of chart 2, and
-- order 935, whose drilling step was planned in that hour and ended later.
INSERT INTO tblWorkPlanDef (WPNo, Description, Type, Short, PictureNo, PNo) VALUES (13, 'Drill and measure housing', 1, 'Drill+measure', 0, 13);
INSERT INTO tblStepDef (WPNo, StepNo, Description, OpNo, NextStepNo, FirstStep, ErrorStepNo, NewPNo, OpNoType, ResourceID, TransportTime, ErrorStep, SqlWrite, WorkingTimeCalc) VALUES
  (13, 20, 'Drill and measure', 510, 0, 1, 0, 0, 1, 2, 0, 0, NULL, NULL);
INSERT INTO tblParts (PNo, Type, Description, Picture, WPNo, BasePallet, MrpType, SafetyStock, LotSize) VALUES (13, 3, 'Housing measured', '', 13, 0, 0, 0, 1);
INSERT INTO tblMachineReport (ResourceID, `TimeStamp`, AutomaticMode, ManualMode, Busy, `Reset`, ErrorL0, ErrorL1, ErrorL2) VALUES
  (2, '2024-03-04 10:00:00', 1, 0, 0, 0, 0, 0, 0),
  (2, '2024-03-04 10:10:00', 1, 0, 1, 0, 0, 0, 0),
  (2, '2024-03-04 10:40:00', 1, 0, 0, 0, 0, 1, 0),
  (2, '2024-03-04 10:50:00', 0, 1, 0, 1, 0, 0, 0);
INSERT INTO tblPartsReport (ResourceID, `TimeStamp`, PNo, ErrorID) VALUES
  (2, '2024-03-04 10:06:00', 13, 0), (2, '2024-03-04 10:16:00', 13, 0), (2, '2024-03-04 10:26:00', 13, 2),
  (2, '2024-03-04 10:36:00', 13, 0), (2, '2024-03-04 10:46:00', 13, 0);
INSERT INTO tblOperationParameter (OpNo, ParameterNo, Description, DataType, LowLimit, HighLimit, ParameterType, Parameter, QuerryChooseParameter, ValueType, StringLength) VALUES
  (510, 11, 'Depth upper limit', 2, 1, 50, 1, 13, NULL, 1, 0),
  (510, 12, 'Depth lower limit', 2, 1, 50, 1, 8, NULL, 1, 0),
  (510, 13, 'Depth default', 2, 1, 50, 1, 10, NULL, 1, 0);
INSERT INTO tblChartDef (ChartNo, Description, OpNo, Parameter, UpperLimit, LowerLimit, `Default`) VALUES (2, 'Drilling depth with limits', 510, 1, 11, 12, 13);
INSERT INTO tblFinOrder (ONo, PlanedStart, PlanedEnd, `Start`, `End`, CNo, State, Enabled, `Release`) VALUES
  (931, '2024-03-04 10:00:00', '2024-03-04 10:05:00', '2024-03-04 10:00:00', '2024-03-04 10:06:00', 1, 100, 1, '2024-03-04 09:55:00'),
  (932, '2024-03-04 10:10:00', '2024-03-04 10:15:00', '2024-03-04 10:10:00', '2024-03-04 10:16:00', 2, 100, 1, '2024-03-04 09:55:00'),
  (933, '2024-03-04 10:20:00', '2024-03-04 10:25:00', '2024-03-04 10:20:00', '2024-03-04 10:26:00', 1, 100, 1, '2024-03-04 09:55:00'),
  (934, '2024-03-04 10:30:00', '2024-03-04 10:35:00', '2024-03-04 10:30:00', '2024-03-04 10:36:00', 2, 100, 1, '2024-03-04 09:55:00'),
  (935, '2024-03-04 10:50:00', '2024-03-04 10:56:00', '2024-03-04 10:50:00', '2024-03-04 11:05:00', 1, 100, 1, '2024-03-04 09:55:00');
INSERT INTO tblFinOrderPos (ONo, OPos, PlanedStart, PlanedEnd, `Start`, `End`, WPNo, StepNo, MainOPos, State, ResourceID, OpNo, WONo, PNo, `Error`, subOrderBlocked) VALUES
  (931, 1, '2024-03-04 10:00:00', '2024-03-04 10:05:00', '2024-03-04 10:00:00', '2024-03-04 10:06:00', 13, 20, 0, 100, 2, 510, 0, 13, 0, 0),
  (931, 2, '2024-03-04 10:01:00', '2024-03-04 10:05:00', '2024-03-04 10:01:00', '2024-03-04 10:05:30', 13, 20, 0, 100, 2, 510, 0, 13, 0, 0),
  (932, 1, '2024-03-04 10:10:00', '2024-03-04 10:15:00', '2024-03-04 10:10:00', '2024-03-04 10:16:00', 13, 20, 0, 100, 2, 510, 0, 13, 0, 0),
  (933, 1, '2024-03-04 10:20:00', '2024-03-04 10:25:00', '2024-03-04 10:20:00', '2024-03-04 10:26:00', 13, 20, 0, 100, 2, 510, 0, 13, 0, 0),
  (934, 1, '2024-03-04 10:30:00', '2024-03-04 10:35:00', '2024-03-04 10:30:00', '2024-03-04 10:36:00', 13, 20, 0, 100, 2, 510, 0, 13, 0, 0),
  (935, 1, '2024-03-04 10:50:00', '2024-03-04 10:56:00', '2024-03-04 10:50:00', '2024-03-04 11:05:00', 13, 20, 0, 100, 2, 510, 0, 13, 0, 0);
INSERT INTO tblFinStep (WPNo, StepNo, ONo, OPos, Description, OpNo, NextStepNo, FirstStep, ErrorStepNo, NewPNo, PlanedStart, PlanedEnd, `Start`, `End`, OpNoType, ResourceID, TransportTime, ErrorStep) VALUES
  (13, 20, 931, 1, 'Drill and measure', 510, 0, 1, 0, 0, '2024-03-04 10:01:00', '2024-03-04 10:04:00', '2024-03-04 10:01:00', '2024-03-04 10:05:00', 1, 2, NULL, 0),
  (13, 20, 932, 1, 'Drill and measure', 510, 0, 1, 0, 0, '2024-03-04 10:11:00', '2024-03-04 10:14:00', '2024-03-04 10:11:00', '2024-03-04 10:15:00', 1, 2, NULL, 0),
  (13, 20, 933, 1, 'Drill and measure', 510, 0, 1, 0, 0, '2024-03-04 10:21:00', '2024-03-04 10:24:00', '2024-03-04 10:21:00', '2024-03-04 10:25:00', 1, 2, NULL, 0),
  (13, 20, 934, 1, 'Drill and measure', 510, 0, 1, 0, 0, '2024-03-04 10:31:00', '2024-03-04 10:34:00', '2024-03-04 10:31:00', '2024-03-04 10:35:00', 1, 2, NULL, 0),
  (13, 20, 935, 1, 'Drill and measure', 510, 0, 1, 0, 0, '2024-03-04 10:51:00', '2024-03-04 10:54:00', '2024-03-04 10:51:00', '2024-03-04 11:02:00', 1, 2, NULL, 0);
INSERT INTO tblFinStepParameter (WPNo, StepNo, ONo, OPos, ParameterNo, Parameter) VALUES
  (13, 20, 931, 1, 1, 9), (13, 20, 931, 1, 11, 13), (13, 20, 931, 1, 12, 8), (13, 20, 931, 1, 13, 10),
  (13, 20, 932, 1, 1, 10), (13, 20, 932, 1, 11, 13), (13, 20, 932, 1, 12, 8), (13, 20, 932, 1, 13, 10),
  (13, 20, 933, 1, 1, 10), (13, 20, 933, 1, 11, 13), (13, 20, 933, 1, 12, 8), (13, 20, 933, 1, 13, 10),
  (13, 20, 934, 1, 1, 12), (13, 20, 934, 1, 11, 13), (13, 20, 934, 1, 12, 8), (13, 20, 934, 1, 13, 10),
  (13, 20, 935, 1, 1, 11), (13, 20, 935, 1, 11, 13), (13, 20, 935, 1, 12, 8), (13, 20, 935, 1, 13, 10);
