-- VisDB: the visitor-management database that TransactionServer reads when FVMSEnable is on
-- (T-SQL DDL). Only what the program's code uses.

CREATE TABLE vis_VisitorCheckInRecord (
    ID int IDENTITY(1,1) PRIMARY KEY,
    CardNo nvarchar(20),
    VisitorName nvarchar(100),
    CheckInDateTime datetime,
    CheckOutDateTime datetime
)
GO
CREATE VIEW VisitorCheckInOut_View AS
SELECT ID, CardNo, VisitorName, CheckInDateTime, CheckOutDateTime FROM vis_VisitorCheckInRecord
GO
