-- Master database functions, in PostgreSQL form for the SQL Server stand-in (stubs/SqlServer);
-- the tables are in _ACCTMaster.ini.
-- The database server's machine id: derived from the PostgreSQL cluster's system identifier.
CREATE FUNCTION fnGetMachineGUID() RETURNS uuid LANGUAGE sql STABLE AS
$$SELECT md5(system_identifier::text)::uuid FROM pg_control_system()$$;
