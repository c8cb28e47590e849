-- The rules database that FormImportRules reads and writes, as an empty SQLite database for the
-- OleDb stand-in in stubs/: sqlite3 Rules.mdb < Rules.sql
CREATE TABLE Rules (
    ID INTEGER PRIMARY KEY,
    RuleName TEXT,
    Priority INTEGER DEFAULT 0,
    FromEmail TEXT DEFAULT '',
    ToEmail TEXT DEFAULT '',
    SubjectContains TEXT DEFAULT '',
    BodyContains TEXT DEFAULT '',
    IncomingRule BIT DEFAULT 0,
    StopProcessing BIT DEFAULT 0,
    GroupID INTEGER DEFAULT 0
);
CREATE TABLE RuleActions (
    ID INTEGER PRIMARY KEY,
    RuleID INTEGER,
    Copy BIT DEFAULT 0,
    TargetFolder TEXT DEFAULT '',
    ForwardTo TEXT DEFAULT '',
    [Delete] BIT DEFAULT 0,
    MarkAsRead BIT DEFAULT 0,
    ChangeImportanceTo TEXT DEFAULT '',
    AutoReply TEXT DEFAULT ''
);
