CREATE PROCEDURE sp_CargoCreditoSocio
    @TARJETA nvarchar(50),
    @PVENTA nvarchar(50),
    @NUMREF nvarchar(50),
    @CARGO decimal(18,4),
    @CREDITO decimal(18,4),
    @USUARIO nvarchar(50)
AS
BEGIN
    SET NOCOUNT ON
    -- Books: dbenc113 TarjetasDineroElectr, dbenc30 dbConf_Capturas, dbenc20448 Ticket, dbenc273 PuntosDeVenta.
    DECLARE @CTACLIENTE nvarchar(50), @CTAPVENTA nvarchar(50), @SALDO decimal(18,4), @CAPTURA int
    DECLARE @FOLIO int, @MES int, @ANIO int, @NUMDOC int, @BLOQ int, @REFERENCIA nvarchar(255)
    SELECT @CTACLIENTE = E.CveCtaContable FROM dbenc113 T INNER JOIN eClient E ON E.num_doc = T.ClientId
    WHERE T.TarjetaDineroEl = @TARJETA AND T.num_doc > 0 AND E.num_doc > 0
    SELECT @CTAPVENTA = CveCtaContable FROM dbenc273 WHERE ClavePOS = @PVENTA AND num_doc > 0
    IF @CTACLIENTE IS NULL OR @CTAPVENTA IS NULL
    BEGIN
        SELECT 0 AS RESULTADO, 'Tarjeta o punto de venta inexistente.' AS MENSAJE
        RETURN
    END
    SELECT @SALDO = ISNULL(SUM(Credito), 0) - ISNULL(SUM(Cargo), 0) FROM ePoliza WHERE CveCtaContable = @CTACLIENTE AND num_doc > 0
    IF @CARGO > 0 AND @SALDO < @CARGO
    BEGIN
        SELECT 0 AS RESULTADO, 'Saldo de Dinero Electrónico Insuficiente.' AS MENSAJE
        RETURN
    END
    SELECT @CAPTURA = num_doc FROM dbenc30 WHERE Nombre = 'PolizaCxC' AND num_doc > 0
    SET @MES = MONTH(GETDATE())
    SET @ANIO = YEAR(GETDATE())
    SET @REFERENCIA = 'CARGO/CREDITO SOCIO PUNTO DE VENTA=' + @PVENTA + ' #Refer=' + @NUMREF
    SELECT @FOLIO = ISNULL(MAX(FolioPoliza), 0) + 1 FROM ePoliza WHERE AnioProceso = @ANIO AND MesProceso = @MES AND num_doc > 0
    SELECT @BLOQ = cve_bloq FROM dbCONF_BLOQ WHERE des_bloq = 'ePoliza'
    BEGIN TRAN
    -- The holder's line and the point of sale's line mirror each other.
    UPDATE dbCONF_BLOQ SET FOL_ACT = FOL_ACT + 1 WHERE cve_bloq = @BLOQ
    SELECT @NUMDOC = FOL_ACT FROM dbCONF_BLOQ WHERE cve_bloq = @BLOQ
    INSERT INTO ePoliza (cve_bloq, num_doc, fha_alta, usuario, actualizado, numdocpadre, blqpadre, cont_enc, CveBusqueda1, CveBusqueda2, Estatus,
                         CveCtaContable, CveDepartamento, EstatusDet, ReferenciaMovto, FechaPoliza, FechaMovto, FolioPoliza, NumPoliza, IdCapturaContable,
                         NumMovimiento, Cargo, Credito, NumReferencia, ReferPoliza, MesProceso, AnioProceso)
    VALUES (@BLOQ, @NUMDOC, GETDATE(), @USUARIO, 0, 0, 0, 1, 'FAC', 'FAC', 'P', @CTACLIENTE, '50', 0, @REFERENCIA, GETDATE(), GETDATE(), @FOLIO, 0, @CAPTURA,
            1, @CARGO, @CREDITO, 0, @NUMREF, @MES, @ANIO)
    UPDATE dbCONF_BLOQ SET FOL_ACT = FOL_ACT + 1 WHERE cve_bloq = @BLOQ
    SELECT @NUMDOC = FOL_ACT FROM dbCONF_BLOQ WHERE cve_bloq = @BLOQ
    INSERT INTO ePoliza (cve_bloq, num_doc, fha_alta, usuario, actualizado, numdocpadre, blqpadre, cont_enc, CveBusqueda1, CveBusqueda2, Estatus,
                         CveCtaContable, CveDepartamento, EstatusDet, ReferenciaMovto, FechaPoliza, FechaMovto, FolioPoliza, NumPoliza, IdCapturaContable,
                         NumMovimiento, Cargo, Credito, NumReferencia, ReferPoliza, MesProceso, AnioProceso)
    VALUES (@BLOQ, @NUMDOC, GETDATE(), @USUARIO, 0, 0, 0, 1, 'FAC', 'FAC', 'P', @CTAPVENTA, '50', 0, @REFERENCIA, GETDATE(), GETDATE(), @FOLIO, 0, @CAPTURA,
            1, @CREDITO, @CARGO, 0, @NUMREF, @MES, @ANIO)
    SELECT @BLOQ = cve_bloq FROM dbCONF_BLOQ WHERE des_bloq = 'Ticket'
    UPDATE dbCONF_BLOQ SET FOL_ACT = FOL_ACT + 1 WHERE cve_bloq = @BLOQ
    SELECT @NUMDOC = FOL_ACT FROM dbCONF_BLOQ WHERE cve_bloq = @BLOQ
    INSERT INTO dbenc20448 (cve_bloq, num_doc, fha_alta, usuario, actualizado, numdocpadre, blqpadre, cont_enc, Hotel, Referencia, FolioPoliza, NoTarjeta, UsuarioCargo, Cargo, Credito)
    VALUES (@BLOQ, @NUMDOC, GETDATE(), @USUARIO, 0, 0, 0, 1, @PVENTA, @NUMREF, CONVERT(nvarchar(50), @FOLIO), @TARJETA, @USUARIO, @CARGO, @CREDITO)
    COMMIT TRAN
    SELECT 1 AS RESULTADO, @FOLIO AS FOLIOPOLIZA
END
