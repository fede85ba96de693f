-- A small accounting database for the 006 example: entries (Mes 0 is the opening) and the four
-- procedures ProcesadorExcel calls. @Empresa and @Cuenta of the balance procedures are
-- conditions (" Cod_Empresa=1", " (Cuenta ='430')"); those of con_DevApertura are plain values.
CREATE TABLE Empresas (Codigo int NOT NULL, Nombre varchar(50) NULL)
GO
INSERT INTO Empresas VALUES (1, 'Acme'); INSERT INTO Empresas VALUES (2, 'Beta')
GO
CREATE TABLE Apuntes (Cod_Empresa int, Ejercicio int, Cuenta varchar(10), Mes int, Dpto int, Debe money, Haber money)
GO
INSERT INTO Apuntes VALUES (1, 2026, '430', 0, 0, 1000, 0); INSERT INTO Apuntes VALUES (1, 2026, '430', 1, 0, 200, 50);
INSERT INTO Apuntes VALUES (1, 2026, '430', 2, 2, 300, 0); INSERT INTO Apuntes VALUES (1, 2026, '431', 1, 0, 0, 75.5);
INSERT INTO Apuntes VALUES (2, 2026, '430', 1, 0, 40, 0); INSERT INTO Apuntes VALUES (1, 2025, '430', 3, 0, 500, 100);
INSERT INTO Apuntes VALUES (1, 2025, '430', 0, 0, 10, 0)
GO
CREATE PROCEDURE con_DevSaldoMesBalance @Empresa varchar(500), @Ejercicio int, @Cuenta varchar(500), @MesI int, @MesF int, @Dpto int AS
DECLARE @sql nvarchar(2000);
SET @sql = N'SELECT ISNULL(SUM(Debe - Haber), 0) FROM Apuntes WHERE ' + @Empresa + N' AND ' + @Cuenta + N' AND Ejercicio = ' + CAST(@Ejercicio AS nvarchar(10)) +
  N' AND Mes BETWEEN ' + CAST(@MesI AS nvarchar(10)) + N' AND ' + CAST(@MesF AS nvarchar(10)) + N' AND (' + CAST(@Dpto AS nvarchar(10)) + N' = 0 OR Dpto = ' + CAST(@Dpto AS nvarchar(10)) + N')';
EXEC (@sql);
RETURN 0
GO
CREATE PROCEDURE con_DevDebeMesBalance @Empresa varchar(500), @Ejercicio int, @Cuenta varchar(500), @MesI int, @MesF int, @Dpto int AS
DECLARE @sql nvarchar(2000);
SET @sql = N'SELECT ISNULL(SUM(Debe), 0) FROM Apuntes WHERE ' + @Empresa + N' AND ' + @Cuenta + N' AND Ejercicio = ' + CAST(@Ejercicio AS nvarchar(10)) +
  N' AND Mes BETWEEN ' + CAST(@MesI AS nvarchar(10)) + N' AND ' + CAST(@MesF AS nvarchar(10)) + N' AND (' + CAST(@Dpto AS nvarchar(10)) + N' = 0 OR Dpto = ' + CAST(@Dpto AS nvarchar(10)) + N')';
EXEC (@sql);
RETURN 0
GO
CREATE PROCEDURE con_DevHaberMesBalance @Empresa varchar(500), @Ejercicio int, @Cuenta varchar(500), @MesI int, @MesF int, @Dpto int AS
DECLARE @sql nvarchar(2000);
SET @sql = N'SELECT ISNULL(SUM(Haber), 0) FROM Apuntes WHERE ' + @Empresa + N' AND ' + @Cuenta + N' AND Ejercicio = ' + CAST(@Ejercicio AS nvarchar(10)) +
  N' AND Mes BETWEEN ' + CAST(@MesI AS nvarchar(10)) + N' AND ' + CAST(@MesF AS nvarchar(10)) + N' AND (' + CAST(@Dpto AS nvarchar(10)) + N' = 0 OR Dpto = ' + CAST(@Dpto AS nvarchar(10)) + N')';
EXEC (@sql);
RETURN 0
GO
CREATE PROCEDURE con_DevApertura @Empresa varchar(500), @Ejercicio int, @Cuenta varchar(20), @Dpto int AS
SELECT ISNULL(SUM(Debe - Haber), 0) FROM Apuntes WHERE CAST(Cod_Empresa AS varchar(10)) = @Empresa AND Cuenta = @Cuenta AND Ejercicio = @Ejercicio AND Mes = 0 AND (@Dpto = 0 OR Dpto = @Dpto);
RETURN 0
GO
