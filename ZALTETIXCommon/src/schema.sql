-- SQLite schema of the server database and of the monitor database (the SQL Server databases that
-- MonitorRequest / MonitorRule read and write through System.Data.SqlClient; here SQLite files behind
-- the stand-in in stubs/SqlClient). Both databases are made from this file: the server DB calls use
-- all columns and let ID be generated, the monitor DB calls use the schedule columns and ErrorCount and
-- keep the ID given to them. Make one with: sqlite3 monitor.db < schema.sql
CREATE TABLE MonitorRequests (
	ID INTEGER PRIMARY KEY,
	dtModified DATETIME,
	dtClosed DATETIME,
	Protocol INT,
	URL TEXT,
	Port INT,
	UserName TEXT,
	Password TEXT,
	UsePassive BIT,
	HashCode TEXT,
	CheckContent BIT,
	AlertOnChange BIT,
	IsActive BIT,
	ErrorCount INT NOT NULL DEFAULT 0,
	ServerList TEXT,
	UserID INT,
	Name TEXT,
	ContentStartTag TEXT,
	ContentEndTag TEXT,
	Hoster TEXT
);

CREATE TABLE MonitorRules (
	ID INTEGER PRIMARY KEY,
	RequestID INT,
	StartTime DATETIME,
	EndTime DATETIME,
	GMT INT,
	WeekDays INT,
	CheckPeriod INT,
	SendAfter INT,
	dtNextCheck DATETIME,
	TextDown TEXT,
	TextUp TEXT,
	AlertType INT,
	Email TEXT,
	SMS TEXT,
	Name TEXT,
	PhoneCallNumber TEXT,
	IsActive BIT
);
