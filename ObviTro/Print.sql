-- Print.mdb: the Song table that PrileZa's Setup > Print fills (ClassPrintMdbColumnValue, one row
-- per song) and the print tool reads by column name (ClassSongData). The build makes the SQLite
-- file Print.mdb beside "EVMETOR Print.exe" from this text. ID is the autonumber that
-- "ALTER TABLE Song ALTER COLUMN `ID` COUNTER (1,1)" starts again.
CREATE TABLE Song (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    Number TEXT,
    SongName TEXT,
    Singer TEXT,
    Lyric TEXT,
    Suit TEXT,
    Gender INTEGER,
    FileFullName TEXT,
    FileType TEXT,
    Lang TEXT,
    LangSort INTEGER,
    Ndx TEXT,
    NdxSort INTEGER,
    Strokes TEXT,
    PinyinQuick TEXT,
    PinyinTwQuick TEXT,
    Pinyin TEXT,
    PinyinTw TEXT,
    PinyinNdx TEXT,
    PinyinTwNdx TEXT
);
