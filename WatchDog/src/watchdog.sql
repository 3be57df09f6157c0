-- Schema of WatchDog's database (watchdog.mdb, a SQLite file here; the program reaches it through the
-- OleDb stand-in and C1.Data over Mono.Data.Sqlite). Declared types pick the .NET types that
-- Mono.Data.Sqlite returns: INTEGER -> Int64, INT -> Int32, BOOLEAN -> Boolean, DATETIME -> DateTime,
-- TEXT -> String, BLOB -> Byte(). Dates are stored as text 'yyyy-MM-dd HH:mm:ss[.ffffff]', local time.
-- Create: sqlite3 watchdog.mdb < watchdog.sql

CREATE TABLE MonitorRequests (
    ID            INTEGER PRIMARY KEY AUTOINCREMENT,
    Name          TEXT,
    Protocol      INT NOT NULL DEFAULT 0,
    URL           TEXT,
    Port          INT DEFAULT 0,
    UserName      TEXT,
    Password      TEXT,
    UsePassive    BOOLEAN DEFAULT 0,
    HashCode      TEXT,
    CheckContent  BOOLEAN DEFAULT 0,
    AlertOnChange BOOLEAN DEFAULT 0,
    IsActive      BOOLEAN DEFAULT 1,
    Loaded        BOOLEAN DEFAULT 0,
    ErrorCount    INT DEFAULT 0,
    LastPageID    INT DEFAULT 0,
    Hoster        TEXT,
    dtModified    DATETIME DEFAULT (datetime('now','localtime'))
);

CREATE TABLE MonitorRules (
    ID              INTEGER PRIMARY KEY AUTOINCREMENT,
    RequestID       INT NOT NULL,
    Name            TEXT,
    IsActive        BOOLEAN DEFAULT 1,
    StartTime       DATETIME,
    EndTime         DATETIME,
    WeekDays        INT DEFAULT 127,
    CheckPeriod     INT DEFAULT 0,
    SendAfter       INT DEFAULT 0,
    dtNextCheck     DATETIME DEFAULT (datetime('now','localtime')),
    AlertType       INT DEFAULT 0,
    Email           TEXT,
    SMS             TEXT,
    PhoneCallNumber TEXT,
    EmailTextDown   TEXT,
    EmailTextUp     TEXT,
    SMSTextDown     TEXT,
    SMSTextUp       TEXT,
    PopupTextDown   TEXT,
    PopupTextUp     TEXT
);
CREATE INDEX ixRulesRequest ON MonitorRules (RequestID);

CREATE TABLE MonitorResponses (
    ID                INTEGER PRIMARY KEY AUTOINCREMENT,
    RequestID         INT NOT NULL,
    RuleID            INT,
    dtCreated         DATETIME DEFAULT (datetime('now','localtime')),
    ReplyTime         INT DEFAULT 0,
    LoadTime          INT DEFAULT 0,
    IsChanged         BOOLEAN DEFAULT 0,
    HashCode          TEXT,
    StatusCode        INT DEFAULT 0,
    StatusDescription TEXT,
    AlertError        TEXT,
    PageID            INT DEFAULT 0
);
CREATE INDEX ixResponsesRequest ON MonitorResponses (RequestID, dtCreated);

CREATE TABLE Pages (
    PK_ID      INTEGER PRIMARY KEY AUTOINCREMENT,
    RequestID  INT NOT NULL,
    dtCreated  DATETIME DEFAULT (datetime('now','localtime')),
    DataType   TEXT,
    DataLength INT DEFAULT 0,
    DataHash   TEXT,
    Data       BLOB
);
CREATE INDEX ixPagesRequest ON Pages (RequestID);

CREATE TABLE SMSKeys (
    Key     TEXT NOT NULL PRIMARY KEY,
    Credits INT DEFAULT 0
);

CREATE TABLE AlertsLog (
    ID            INTEGER PRIMARY KEY AUTOINCREMENT,
    FK_RequestID  INT NOT NULL,
    FK_ResponseID INTEGER,
    AlertType     INT DEFAULT 0,
    AlertError    TEXT,
    dtCreated     DATETIME DEFAULT (datetime('now','localtime'))
);
CREATE INDEX ixAlertsRequest ON AlertsLog (FK_RequestID);

-- Saved query run by GetMonitoredRequestsMethod (CommandType.StoredProcedure "getRequests"): the due
-- rules of active monitors and active rules whose monitor is not Loaded; columns read by position.
CREATE VIEW getRequests AS
SELECT r.ID AS RuleID, r.StartTime, r.EndTime, r.WeekDays, r.CheckPeriod, r.SendAfter,
       m.ID AS RequestID, m.Protocol, m.URL, m.Port, m.UserName, m.Password, m.UsePassive, m.HashCode,
       m.CheckContent, m.AlertOnChange, m.ErrorCount,
       r.AlertType, r.Email, r.SMS, r.EmailTextDown, r.EmailTextUp, r.SMSTextDown, r.SMSTextUp,
       r.PopupTextDown, r.PopupTextUp
FROM MonitorRules r INNER JOIN MonitorRequests m ON m.ID = r.RequestID
WHERE m.IsActive AND r.IsActive AND NOT IFNULL(m.Loaded, 0)
  AND IFNULL(datetime(r.dtNextCheck), '') <= datetime('now', 'localtime');
