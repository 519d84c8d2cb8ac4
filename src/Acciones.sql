-- Table Acciones of database Sistemas, written by FuncionesDebugeo.IngresarAccion.
-- Fecha is yyyyMMdd and Hora HHmmss, both as text. SQL Server and SQLite both accept it.
CREATE TABLE Acciones (Etiqueta VARCHAR(255), Mensaje VARCHAR(4000), Fecha CHAR(8), Hora CHAR(6));
