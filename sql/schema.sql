-- Base de una exposición: la misma para cada catálogo (evlarix, aolsg2006, aollk2006, aolmt2006, aolmd2006, aoleu2006).
CREATE TABLE Visitantes (Nombre varchar(100), Apellido varchar(100), [Nombre de medio] varchar(100))
GO
CREATE VIEW vwVisitantes AS SELECT [Nombre de medio], Nombre, Apellido FROM Visitantes
GO
CREATE PROCEDURE spGrillaVisitantesPrensa AS
SELECT * FROM vwVisitantes ORDER BY [Nombre de medio]
GO
CREATE PROCEDURE spTotalesAcreditacionPrensa AS
SELECT 'Prensa' AS Tipo, COUNT(*) AS Cantidad FROM vwVisitantes
GO
