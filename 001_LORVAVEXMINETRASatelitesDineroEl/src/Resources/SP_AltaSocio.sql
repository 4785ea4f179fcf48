CREATE PROCEDURE SP_AltaSocio
    @TARJETA nvarchar(50),
    @NOMBRE nvarchar(300),
    @RFC nvarchar(20),
    @EMAIL nvarchar(500)
AS
BEGIN
    SET NOCOUNT ON
    DECLARE @NUMDOC int
    -- The card must be in the pool (dbenc113, book TarjetasDineroElectr) and still free.
    IF NOT EXISTS (SELECT * FROM dbenc113 WHERE TarjetaDineroEl = @TARJETA AND ClientId = '-1' AND num_doc > 0)
    BEGIN
        SELECT 0 AS RESULTADO, 'La tarjeta no existe en el pool o ya fue asignada.' AS MENSAJE
        RETURN
    END
    IF EXISTS (SELECT * FROM eClient WHERE Email = @EMAIL AND num_doc > 0)
    BEGIN
        SELECT 0 AS RESULTADO, 'El correo ya está registrado.' AS MENSAJE
        RETURN
    END
    BEGIN TRAN
    UPDATE dbCONF_BLOQ SET FOL_ACT = FOL_ACT + 1 WHERE des_bloq = 'eClient'
    SELECT @NUMDOC = FOL_ACT FROM dbCONF_BLOQ WHERE des_bloq = 'eClient'
    INSERT INTO eClient (cve_bloq, num_doc, fha_alta, usuario, actualizado, numdocpadre, blqpadre, cont_enc,
                         Tarjeta, NombreComercial, RazonSocial, RFC, Email, CveCtaContable, UsrSocio, Estatus, MensajeAlta)
    SELECT cve_bloq, @NUMDOC, GETDATE(), 'SP_AltaSocio', 0, 0, 0, 1,
           @TARJETA, @NOMBRE, @NOMBRE, @RFC, @EMAIL, @TARJETA, @EMAIL, 1, 'Alta de tarjeta ' + @TARJETA
    FROM dbCONF_BLOQ WHERE des_bloq = 'eClient'
    UPDATE dbenc113 SET ClientId = CONVERT(nvarchar(255), @NUMDOC), actualizado = 1 WHERE TarjetaDineroEl = @TARJETA AND num_doc > 0
    COMMIT TRAN
    SELECT 1 AS RESULTADO, @NUMDOC AS NUM_DOC
END
