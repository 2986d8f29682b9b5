-- NFC-e and SAT management (issue 16): voided ranges, the day's receipts listed and their XML
-- exported, the SAT windows, and the ICMS-rate lookups of the sale and the notes.

-- T-SQL's ISNULL converts the replacement to the first argument's type: ISNULL(text, 0) is '0',
-- ISNULL(date, 0) is 1900-01-01 (the distribution XML's protocol fields, Gera_XML_Distribuicao);
-- ISNULL(varchar, '') stays text (the string form is preferred over the integer one).
CREATE FUNCTION isnull(text, integer) RETURNS text
  LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, $2::text)';
CREATE FUNCTION isnull(timestamp, integer) RETURNS timestamp
  LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, timestamp ''1900-01-01'' + $2 * interval ''1 day'')';
CREATE FUNCTION isnull(text, text) RETURNS text
  LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, $2)';
