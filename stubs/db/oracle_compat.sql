-- Database stand-in: the Oracle functions and objects the given SQL uses, on PostgreSQL.
CREATE FUNCTION NVL(anycompatible, anycompatible) RETURNS anycompatible LANGUAGE sql IMMUTABLE AS 'SELECT COALESCE($1, $2)';
CREATE VIEW DUAL AS SELECT 'X'::varchar(1) AS DUMMY;
