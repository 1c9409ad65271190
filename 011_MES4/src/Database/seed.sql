-- Seed data of the MES4 database (DSN ZalleviaMES), loaded after schema.sql by stubs/AccessDb/start.sh:
-- the plainest rows each job of 011_MES4 and 001_CalculateWorkingtime needs to have something to work on.

-- Work plan 1 (steps 10 -> 20 -> 30) and two finished orders on it (001_CalculateWorkingtime).
INSERT INTO tblStepDef (WPNo, StepNo, Description, OpNo, NextStepNo, FirstStep, ErrorStepNo, NewPNo, OpNoType, ResourceID, TransportTime, ErrorStep, SqlWrite, WorkingTimeCalc) VALUES
  (1, 10, 'Feed part', 210, 20, 1, 0, 0, 1, 1, 0, 0, NULL, NULL),
  (1, 20, 'Drill', 510, 30, 0, 0, 0, 1, 2, 0, 0, NULL, NULL),
  (1, 30, 'Store part', 211, 0, 0, 0, 0, 1, 1, 0, 0, NULL, NULL);

INSERT INTO tblFinStep (WPNo, StepNo, ONo, OPos, Description, OpNo, NextStepNo, FirstStep, ErrorStepNo, NewPNo, PlanedStart, PlanedEnd, `Start`, `End`, OpNoType, ResourceID, TransportTime, ErrorStep) VALUES
  (1, 10, 1001, 1, 'Feed part', 210, 20, 1, 0, 0, '2024-01-15 08:00:00', '2024-01-15 08:01:00', '2024-01-15 08:00:00', '2024-01-15 08:01:00', 1, 1, NULL, 0),
  (1, 20, 1001, 1, 'Drill', 510, 30, 0, 0, 0, '2024-01-15 08:01:30', '2024-01-15 08:03:30', '2024-01-15 08:01:30', '2024-01-15 08:03:30', 1, 2, NULL, 0),
  (1, 30, 1001, 1, 'Store part', 211, 0, 0, 0, 0, '2024-01-15 08:04:30', '2024-01-15 08:05:00', '2024-01-15 08:04:30', '2024-01-15 08:05:00', 1, 1, NULL, 0),
  (1, 10, 1002, 1, 'Feed part', 210, 20, 1, 0, 0, '2024-01-15 09:00:00', '2024-01-15 09:01:20', '2024-01-15 09:00:00', '2024-01-15 09:01:20', 1, 1, NULL, 0),
  (1, 20, 1002, 1, 'Drill', 510, 30, 0, 0, 0, '2024-01-15 09:01:40', '2024-01-15 09:03:20', '2024-01-15 09:01:40', '2024-01-15 09:03:20', 1, 2, NULL, 0),
  (1, 30, 1002, 1, 'Store part', 211, 0, 0, 0, 0, '2024-01-15 09:04:00', '2024-01-15 09:04:50', '2024-01-15 09:04:00', '2024-01-15 09:04:50', 1, 1, NULL, 0);
