CREATE PROCEDURE usp_CREDITOSOCIO
    @TARJETA nvarchar(50),
    @PVENTA nvarchar(50),
    @NUMREF nvarchar(50),
    @MONTO decimal(18,4),
    @USUARIO nvarchar(50)
AS
BEGIN
    SET NOCOUNT ON
    EXEC sp_CargoCreditoSocio @TARJETA, @PVENTA, @NUMREF, 0, @MONTO, @USUARIO
END
