-- The installer's NUM_DOCs script (ChkAuditaNET.AltergMaestraSATNUM_DOCs, on the book database): creates the table
-- gMaestraSAT when it does not exist and, when it exists, adds its NUM_DOC column where it is missing.
IF OBJECT_ID('gMaestraSAT') IS NULL
    CREATE TABLE gMaestraSAT (NUM_DOC INT NOT NULL DEFAULT 0)
ELSE IF COL_LENGTH('gMaestraSAT', 'NUM_DOC') IS NULL
    ALTER TABLE gMaestraSAT ADD NUM_DOC INT NOT NULL DEFAULT 0
