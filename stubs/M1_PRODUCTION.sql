-- Schema of the SQL Server stand-in: the M1_PRODUCTION tables with only the columns that Inspection Metrics reads.
CREATE TABLE uInspectionResults (uaaCreatedDate DATETIME, uaaEmployeeID NVARCHAR(20), uaaJobID NVARCHAR(20), uaaJobOperationID INT, uaaPartID NVARCHAR(30));
CREATE TABLE uInspectionInstructions (uabPartID NVARCHAR(30), uabJobOperationID INT, uabFrequency INT);
CREATE TABLE JobOperations (jmoJobID NVARCHAR(20), jmoJobOperationID INT, jmoQuantityComplete INT);
