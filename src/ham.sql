-- Database of RC4: load with  mysql -u root < src/ham.sql  (safe to run again).
CREATE DATABASE IF NOT EXISTS ham;
USE ham;

-- One row: the station's own call and position (east and north positive). The fixed id keeps
-- it one row, so REPLACE INTO from the MyLocation dialog swaps it even when MyCall changes.
CREATE TABLE IF NOT EXISTS MyLocation (
   id        TINYINT     NOT NULL DEFAULT 1 PRIMARY KEY,
   MyCall    VARCHAR(20) NOT NULL UNIQUE,
   latitude  DOUBLE      NOT NULL,
   longitude DOUBLE      NOT NULL
);
INSERT IGNORE INTO MyLocation (MyCall, latitude, longitude) VALUES ('MYCALL', 34.83880833, 133.69995833);

-- DXCC entities by prefix. A row with an alias points at another prefix; "*" in an alias takes
-- the digit of the prefix searched. distance and course are filled by Calc; 0,0 means unknown.
CREATE TABLE IF NOT EXISTS DXCCprefix2 (
   id        INT         NOT NULL AUTO_INCREMENT PRIMARY KEY,
   prefix    VARCHAR(10) NOT NULL,
   alias     VARCHAR(10) NOT NULL DEFAULT '',
   country   VARCHAR(64) NOT NULL DEFAULT '',
   continent CHAR(2)     NOT NULL DEFAULT '',
   latitude  DOUBLE      NOT NULL DEFAULT 0,
   longitude DOUBLE      NOT NULL DEFAULT 0,
   distance  INT         NOT NULL DEFAULT 0,
   course    INT         NOT NULL DEFAULT 0,
   INDEX (prefix)
);

-- ITU prefix ranges: start and stop pack three character codes as in Form1.searchITU
-- ("JA0" = 74*10000 + 65*100 + 48).
CREATE TABLE IF NOT EXISTS ITUprefix2 (
   start   INT         NOT NULL,
   stop    INT         NOT NULL,
   country VARCHAR(64) NOT NULL DEFAULT '',
   alias   VARCHAR(10) NOT NULL DEFAULT ''
);

CREATE USER IF NOT EXISTS 'rc4'@'localhost' IDENTIFIED BY 'rc4';
GRANT ALL ON ham.* TO 'rc4'@'localhost';
