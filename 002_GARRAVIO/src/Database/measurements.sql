-- Table that clsDB writes for LIMS type 4 (database export).
-- clsDB sends one "INSERT INTO [measurements] ([col], ...) VALUES (...)" per result row;
-- the columns it fills are chosen in the LIMS window (matching table EXT_NAME -> INT_INDEX).
-- Dates and times arrive as text in the row's own format, so they are kept as text here.
CREATE TABLE IF NOT EXISTS measurements (
    Nummer        VARCHAR(20),
    Name          VARCHAR(100),
    Ort           VARCHAR(100),
    Datum         VARCHAR(20),
    Zeit          VARCHAR(20),
    Zaehler       VARCHAR(20),
    Wert          DOUBLE PRECISION,
    Einheit       VARCHAR(20),
    Bemerkung     VARCHAR(255),
    Verduennung   DOUBLE PRECISION,
    Anwender      VARCHAR(100),
    Seriennummer  VARCHAR(50),
    SampleDate    VARCHAR(20),
    SampleTime    VARCHAR(20),
    SampleAuthor  VARCHAR(100),
    SampleType    VARCHAR(50)
);
