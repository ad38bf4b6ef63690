-- "DB2" export database schema, in its plainest working form, in the SQLite dialect (reached over
-- ODBC with Debian's SQLite3 driver: Driver=SQLite3;Database=<file>). Create the file with
--   sqlite3 <file> < db/DB2.sql
-- Every statement is CREATE ... IF NOT EXISTS, so running it again is harmless.
-- The names are DBManager2's table and column constants; dates are text MM/dd/yyyy, times HH:mm:ss.

-- Export records (DBManager2.InsertTagObservation).
CREATE TABLE IF NOT EXISTS RFIDExports (
    Warehouse  VARCHAR(10),
    RunNumber  VARCHAR(20),
    ItemNumber VARCHAR(20),
    TagId      VARCHAR(32),
    ExportDate CHAR(10),
    ExportTime CHAR(8),
    StatusType CHAR(1),
    R2RSN      CHAR(1)
);

-- Run verifications (DBManager2.InsertRunVerification; UpdateRunVerification by Warehouse and RunNumber).
CREATE TABLE IF NOT EXISTS RunVerification (
    Warehouse  VARCHAR(10),
    RunNumber  VARCHAR(20),
    CreateDate CHAR(10),
    CreateTime CHAR(8),
    RunQty     INTEGER,
    NumberGood INTEGER,
    NumberBad  INTEGER,
    CreateUser INTEGER
);
