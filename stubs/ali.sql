-- Schema of the caller-location table in ali.mdb, for the OLE DB stand-in (stubs/OleDb.vb),
-- which opens ali.mdb as a SQLite file. Make one with: sqlite3 ali.mdb < stubs/ali.sql
-- AliNo is INT so that it fills as Int32; it is not a primary key.
CREATE TABLE ALItable (
    AliNo INT,
    PhoneNo TEXT,
    Name TEXT,
    Address TEXT,
    Town TEXT,
    ZipCode TEXT,
    PhoneClass TEXT,
    Latitude TEXT,
    Longitude TEXT
);
