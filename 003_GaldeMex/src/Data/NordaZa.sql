-- The motor database as SQL text. The Jet stand-in (stubs/OleDb) builds Data/NordaZa.mdb, an SQLite file, from this
-- file when it first opens the database. Tables hold the data; views stand for the saved queries that the code names.
-- Units as the code reads them: torque N·m, speed rpm, inertia kg·m², voltage V, capacitance µF, power W, resistance Ω.
-- Ids are single digits and labels hold no quotes or spaces where the pages put them into script.

CREATE TABLE version (MAJORVERSION TEXT, MINORVERSION TEXT);

-- Read with select * by position: id first, label second.
CREATE TABLE Pl_AmplifierFamily (AmplifierFamilyID INTEGER PRIMARY KEY, AmplifierFamily TEXT);
CREATE TABLE Pl_Voltage (VoltageID INTEGER PRIMARY KEY, Text TEXT, Value DOUBLE);
CREATE TABLE Pl_MotorFamily (MotorFamilyID INTEGER PRIMARY KEY, MotorFamily TEXT);

-- [Rotor Inertia With Break] = -1 marks a motor that has no brake version.
CREATE TABLE MotorData (MotorID INTEGER PRIMARY KEY, Partnumber TEXT COLLATE NOCASE, MotorFamilyID INTEGER,
    [Rotor Inertia] DOUBLE, [Rotor Inertia With Break] DOUBLE, [Maximum Speed] DOUBLE, MotorVoltageRating DOUBLE);

-- Rows of one drive at several voltage settings share a PartNumber and have adjacent ids.
CREATE TABLE AmplifierData (AmplifierID INTEGER PRIMARY KEY, PartNumber TEXT COLLATE NOCASE, AmplifierFamilyID INTEGER,
    Capacitance DOUBLE, DriveVoltageRating INTEGER, VoltageSetting INTEGER, VShuntON INTEGER,
    IntShuntContPowerCapacity DOUBLE, IntShuntPeakPowerCapacity DOUBLE, ExtShuntContPowerLimit DOUBLE,
    ExtShuntPeakPowerLimit DOUBLE, MinShuntResistanceLimit DOUBLE);

-- One row per motor-drive combination at one line voltage.
CREATE TABLE TorqueSpeedData (AMPLIFIERMOTORCOMBID INTEGER PRIMARY KEY, MotorID INTEGER, AmplifierID INTEGER,
    VoltageID INTEGER, ContStallTorque DOUBLE, PeakStallTorque DOUBLE, RatedSpeedAtVoltage DOUBLE,
    SearchPriority INTEGER, DeratingWithBrakes DOUBLE);

-- Every combination has a CONTINUOUS and a PEAK curve, PointNo 1..n with rising speed.
CREATE TABLE TorqueSpeedCurve (AMPLIFIERMOTORCOMBID INTEGER, CURVETYPE TEXT, PointNo INTEGER, Torque DOUBLE,
    Speed DOUBLE, PRIMARY KEY (AMPLIFIERMOTORCOMBID, CURVETYPE, PointNo));

CREATE TABLE ExternalShuntData (ShuntID INTEGER PRIMARY KEY, Partnumber TEXT, Resistance DOUBLE,
    ContPowerCapacity DOUBLE, PeakPowerCapacity DOUBLE);
CREATE TABLE AmplifierExternalShunt (AmplifierID INTEGER, ShuntID INTEGER, PRIMARY KEY (AmplifierID, ShuntID));

-- Read in id order 1..n (at most 9): the i-th row is encoder i.
CREATE TABLE PL_Feedback_Type (EncoderID INTEGER PRIMARY KEY, FeedbackName TEXT);
CREATE TABLE MotorEncoderXRef (MotorID INTEGER, EncoderID INTEGER, Counts INTEGER, DeratingWithBrake DOUBLE,
    Derating DOUBLE, PRIMARY KEY (MotorID, EncoderID));

-- A rotary indexer comes with one motor fitted; product-set sizing offers the motor's combinations with it.
CREATE TABLE Pl_RotaryIndexer (RotaryIndexerID INTEGER PRIMARY KEY, Name TEXT, MotorID INTEGER);

-- Saved queries. The code reads the solutions and their curves side by side with no ORDER BY of its own, so both
-- come in combination order (curves then CONTINUOUS before PEAK, then PointNo). The columns that the code's WHERE
-- names as Table.Field (Pl_MotorFamily.MotorFamilyID, Pl_AmplifierFamily.AmplifierFamilyID, TorqueSpeedData.VoltageID,
-- MotorData.MotorID, AmplifierData.AmplifierID) are shown under their own names.
CREATE VIEW AllSolutions AS
SELECT MotorData.Partnumber AS MotorModel, AmplifierData.PartNumber AS AmplifierModel,
    TorqueSpeedData.AMPLIFIERMOTORCOMBID, MotorData.[Rotor Inertia], MotorData.[Rotor Inertia With Break],
    MotorData.[Maximum Speed], Pl_Voltage.Text, TorqueSpeedData.ContStallTorque, TorqueSpeedData.PeakStallTorque,
    TorqueSpeedData.RatedSpeedAtVoltage, TorqueSpeedData.SearchPriority, MotorData.MotorVoltageRating,
    AmplifierData.Capacitance, AmplifierData.DriveVoltageRating, AmplifierData.VoltageSetting, AmplifierData.VShuntON,
    AmplifierData.IntShuntContPowerCapacity, AmplifierData.IntShuntPeakPowerCapacity,
    AmplifierData.ExtShuntContPowerLimit, AmplifierData.ExtShuntPeakPowerLimit, AmplifierData.MinShuntResistanceLimit,
    AmplifierData.AmplifierID, Pl_Voltage.Value, Pl_AmplifierFamily.AmplifierFamilyID,
    TorqueSpeedData.DeratingWithBrakes, Pl_MotorFamily.MotorFamilyID, MotorData.MotorID, TorqueSpeedData.VoltageID
FROM TorqueSpeedData
    INNER JOIN MotorData ON MotorData.MotorID = TorqueSpeedData.MotorID
    INNER JOIN Pl_MotorFamily ON Pl_MotorFamily.MotorFamilyID = MotorData.MotorFamilyID
    INNER JOIN AmplifierData ON AmplifierData.AmplifierID = TorqueSpeedData.AmplifierID
    INNER JOIN Pl_AmplifierFamily ON Pl_AmplifierFamily.AmplifierFamilyID = AmplifierData.AmplifierFamilyID
    INNER JOIN Pl_Voltage ON Pl_Voltage.VoltageID = TorqueSpeedData.VoltageID
ORDER BY TorqueSpeedData.AMPLIFIERMOTORCOMBID;

CREATE VIEW solutionTSCurve AS
SELECT TorqueSpeedCurve.AMPLIFIERMOTORCOMBID, TorqueSpeedCurve.PointNo, TorqueSpeedCurve.Torque,
    TorqueSpeedCurve.Speed, TorqueSpeedCurve.CURVETYPE, AllSolutions.MotorFamilyID, AllSolutions.AmplifierFamilyID,
    AllSolutions.VoltageID, AllSolutions.MotorID, AllSolutions.AmplifierID
FROM TorqueSpeedCurve
    INNER JOIN AllSolutions ON AllSolutions.AMPLIFIERMOTORCOMBID = TorqueSpeedCurve.AMPLIFIERMOTORCOMBID
ORDER BY TorqueSpeedCurve.AMPLIFIERMOTORCOMBID, TorqueSpeedCurve.CURVETYPE, TorqueSpeedCurve.PointNo;

CREATE VIEW AllSolutions_RI AS
SELECT AllSolutions.*, Pl_RotaryIndexer.Name
FROM AllSolutions INNER JOIN Pl_RotaryIndexer ON Pl_RotaryIndexer.MotorID = AllSolutions.MotorID
ORDER BY AllSolutions.AMPLIFIERMOTORCOMBID, Pl_RotaryIndexer.RotaryIndexerID;

CREATE VIEW solutionTSCurve_RI AS
SELECT solutionTSCurve.*
FROM solutionTSCurve INNER JOIN Pl_RotaryIndexer ON Pl_RotaryIndexer.MotorID = solutionTSCurve.MotorID
ORDER BY solutionTSCurve.AMPLIFIERMOTORCOMBID, Pl_RotaryIndexer.RotaryIndexerID, solutionTSCurve.CURVETYPE,
    solutionTSCurve.PointNo;

CREATE VIEW AllAmplifierExternalShuntCombinations AS
SELECT AmplifierExternalShunt.AmplifierID, ExternalShuntData.ShuntID, ExternalShuntData.Partnumber,
    ExternalShuntData.Resistance, ExternalShuntData.ContPowerCapacity, ExternalShuntData.PeakPowerCapacity
FROM AmplifierExternalShunt INNER JOIN ExternalShuntData ON ExternalShuntData.ShuntID = AmplifierExternalShunt.ShuntID
ORDER BY AmplifierExternalShunt.AmplifierID, ExternalShuntData.ShuntID;

-- Seed. SystemSizing.ini [VERSION] DBVersion=5.2.1 matches this row (major 5, minor Val("2.1")).
INSERT INTO version VALUES ('5', '2.1');

INSERT INTO Pl_AmplifierFamily VALUES (1, 'Centurion DSA/DSM Family of Servo Drives'), (2, 'MMC-SD Family of Servo Drives');

-- 2 and 5 are the combined ratings, left out of the lists; the selector adds them to 1/3 and 4/6.
INSERT INTO Pl_Voltage VALUES (1, '115', 115), (2, '115/230', 230), (3, '230', 230), (4, '400', 400),
    (5, '400/460', 460), (6, '460', 460);

INSERT INTO Pl_MotorFamily VALUES (1, 'AKM'), (2, 'CDDR'), (3, 'DDR'), (4, 'FSM'), (5, 'LSM'), (6, 'MSM'), (7, 'YSM');

INSERT INTO MotorData VALUES
    (1, 'AKM-M1', 1, 0.000033, 0.000039, 6000, 230),
    (2, 'AKM-M2', 1, 0.00016, 0.00019, 5000, 460),
    (3, 'DDR-M1', 3, 0.005, -1, 500, 460),
    (4, 'YSM-M1', 7, 0.000011, 0.000014, 5000, 230);

INSERT INTO AmplifierData VALUES
    (1, 'DSA-06', 1, 1000, 240, 115, 390, 20, 2500, 200, 7000, 20),
    (2, 'DSA-06', 1, 1000, 240, 230, 390, 20, 2500, 200, 7000, 20),
    (3, 'MMC-SD-2.4-230', 2, 1400, 240, 230, 390, 15, 1500, 0, 0, 0),
    (4, 'MMC-SD-1.3-460', 2, 470, 480, 460, 780, 40, 4000, 400, 9500, 60);

INSERT INTO TorqueSpeedData VALUES
    (1, 1, 1, 1, 1.2, 4.0, 3000, 2, 0.05),
    (2, 1, 2, 3, 1.2, 4.0, 6000, 1, 0.05),
    (3, 1, 3, 2, 1.2, 3.6, 6000, 2, 0.05),
    (4, 2, 4, 6, 4.5, 13.0, 5000, 1, 0.2),
    (5, 2, 4, 4, 4.5, 13.0, 4300, 2, 0.2),
    (6, 3, 4, 5, 20.0, 55.0, 400, 3, 0),
    (7, 4, 1, 1, 0.6, 1.8, 3000, 2, 0.03),
    (8, 4, 3, 3, 0.6, 1.7, 5000, 1, 0.03);

-- Four points per curve, from standstill to the rated speed: the continuous torque falls off gently, the peak torque
-- holds to a third of the speed and then falls with the bus voltage.
WITH Shape (CURVETYPE, PointNo, SpeedFraction, TorqueFraction) AS (VALUES
    ('CONTINUOUS', 1, 0.0, 1.0), ('CONTINUOUS', 2, 1.0 / 3, 0.97), ('CONTINUOUS', 3, 2.0 / 3, 0.9), ('CONTINUOUS', 4, 1.0, 0.78),
    ('PEAK', 1, 0.0, 1.0), ('PEAK', 2, 1.0 / 3, 1.0), ('PEAK', 3, 2.0 / 3, 0.82), ('PEAK', 4, 1.0, 0.5))
INSERT INTO TorqueSpeedCurve
SELECT TorqueSpeedData.AMPLIFIERMOTORCOMBID, Shape.CURVETYPE, Shape.PointNo,
    ROUND(Shape.TorqueFraction * CASE Shape.CURVETYPE WHEN 'PEAK' THEN PeakStallTorque ELSE ContStallTorque END, 3),
    ROUND(Shape.SpeedFraction * RatedSpeedAtVoltage)
FROM TorqueSpeedData, Shape;

INSERT INTO ExternalShuntData VALUES (1, 'ERH-26', 33, 200, 4600), (2, 'ERH-44', 22, 400, 6900), (3, 'ERH-68', 66, 300, 9200);

-- Drive 3 has no external shunt.
INSERT INTO AmplifierExternalShunt VALUES (1, 1), (1, 2), (2, 1), (2, 2), (4, 3);

INSERT INTO PL_Feedback_Type VALUES (1, 'Resolver'), (2, 'Sine Encoder'), (3, 'Incremental Encoder');

-- Pairs left out show as NA.
INSERT INTO MotorEncoderXRef VALUES
    (1, 1, 65536, 0.08, 0.05), (1, 2, 1048576, 0.06, 0.03), (1, 3, 8192, 0.06, 0.03),
    (2, 1, 65536, 0.3, 0.2), (2, 2, 1048576, 0.25, 0.15),
    (3, 2, 1048576, 0, 0.5),
    (4, 3, 8192, 0.04, 0.02);

INSERT INTO Pl_RotaryIndexer VALUES (1, 'RI-90-AKM-M1', 1), (2, 'RI-140-AKM-M2', 2);
