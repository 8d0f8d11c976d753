-- The tables of the ZoneDial database that the status window reads, for SQLite.
-- Dates and times are stored as text 'yyyy-MM-dd HH:mm:ss'; a time alone falls on 1899-12-30.
CREATE TABLE tbl_Zone (
    fPK INTEGER PRIMARY KEY,
    fName TEXT,
    fZoneNumber INTEGER
);

CREATE TABLE tbl_Executed_Overrides (
    fPK INTEGER PRIMARY KEY,
    rZone INTEGER REFERENCES tbl_Zone (fPK),
    rCurtailedRequest INTEGER,
    fType INTEGER,
    fExecuted INTEGER,
    fCancelled INTEGER,
    fExecuteTryCount INTEGER,
    fTimeDuration INTEGER,
    fDurationMinutes INTEGER,
    fStartDate TEXT,
    fStartTime TEXT,
    fEndDate TEXT,
    fEndTime TEXT,
    fSchedulerExecuteDate TEXT,
    fSchedulerExecuteTime TEXT,
    fCallConfirmedDate TEXT,
    fCallConfirmedTime TEXT,
    fOPCTagName TEXT,
    fDeviceAddress TEXT,
    fInstanceNumber INTEGER,
    fObjectCode INTEGER,
    fAttribute INTEGER
);

CREATE TABLE tbl_Status (
    fLastLoginDate TEXT,
    fLastLoginTime TEXT,
    fSchedulerLastDate TEXT,
    fSchedulerLastTime TEXT
);

CREATE TABLE tbl_Configuration (
    fWebURL TEXT,
    fLocalURL TEXT
);
