-- Esquema PostgreSQL do módulo, no lugar do SQL Server: um esquema por camada de dados.
CREATE SCHEMA IF NOT EXISTS ident;
CREATE SCHEMA IF NOT EXISTS sase;
CREATE SCHEMA IF NOT EXISTS ensinobasico;
CREATE SCHEMA IF NOT EXISTS cydania;
