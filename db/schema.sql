-- MileVex database schema (T-SQL), one table as the code uses it.
-- The SQL Server stand-in (stubs/SqlServer) creates a fresh database from this file and data.sql.

CREATE TABLE ESCRITOR (
    NOME nvarchar(50) NOT NULL,
    DES nvarchar(4000) NULL
)
GO
