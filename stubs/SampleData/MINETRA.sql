-- Sample data of the ERP's system database, as the ERP's own screens would enter it once the
-- module is installed (run after DineroElectronico.exe CHK): points of sale and their income
-- accounts, the pool of cards (one assigned to a holder with a balance of 1000), the accounting
-- period and the capture configuration of the policies.
CREATE PROCEDURE SampleData_Alta @Book nvarchar(100), @Columns nvarchar(1000), @Values nvarchar(2000)
AS
BEGIN
    DECLARE @Table nvarchar(100), @Bloq int, @Folio int
    SELECT @Table = tabla_enc, @Bloq = cve_bloq FROM dbCONF_BLOQ WHERE des_bloq = @Book
    UPDATE dbCONF_BLOQ SET FOL_ACT = FOL_ACT + 1 WHERE cve_bloq = @Bloq
    SELECT @Folio = FOL_ACT FROM dbCONF_BLOQ WHERE cve_bloq = @Bloq
    DECLARE @Sql nvarchar(max)
    SET @Sql = 'INSERT INTO ' + @Table + ' (cve_bloq, num_doc, fha_alta, usuario, actualizado, numdocpadre, blqpadre, cont_enc, ' + @Columns + ') VALUES ('
        + CONVERT(nvarchar(10), @Bloq) + ', ' + CONVERT(nvarchar(10), @Folio) + ', GETDATE(), ''ADMIN'', 0, 0, 0, 1, ' + @Values + ')'
    EXEC (@Sql)
END
GO
EXEC SampleData_Alta 'PuntosDeVenta', 'DescripcionPOS, ClavePOS, CveCtaContable, IdPropiedad', '''Restaurante'', ''REST99'', ''4010000001'', ''1'''
EXEC SampleData_Alta 'PuntosDeVenta', 'DescripcionPOS, ClavePOS, CveCtaContable, IdPropiedad', '''Bar Lobby'', ''BAR01'', ''4010000002'', ''1'''
EXEC SampleData_Alta 'eCuentaContable', 'CveCtaContable, Descripcion', '''4010000001'', ''Ingresos restaurante'''
EXEC SampleData_Alta 'eCuentaContable', 'CveCtaContable, Descripcion', '''4010000002'', ''Ingresos bar'''
EXEC SampleData_Alta 'eCuentaContable', 'CveCtaContable, Descripcion', '''4440000001'', ''Reinicio de saldos'''
EXEC SampleData_Alta 'dbConf_Capturas', 'Nombre, Descripcion', '''PolizaCxC'', ''Pólizas de cuentas por cobrar'''
EXEC SampleData_Alta 'eClient', 'Tarjeta, NombreComercial, RazonSocial, RFC, Email, CveCtaContable, UsrSocio, Estatus, Cancelado', '''7519359713648045'', ''Ana Pérez'', ''Ana Pérez'', ''PEAA800101AAA'', ''ana@example.com'', ''7519359713648045'', ''ana@example.com'', 1, 0'
EXEC SampleData_Alta 'TarjetasDineroElectr', 'TarjetaDineroEl, ClientId', '''7519359713648045'', ''1'''
EXEC SampleData_Alta 'TarjetasDineroElectr', 'TarjetaDineroEl, ClientId', '''7519359713648046'', ''-1'''
EXEC SampleData_Alta 'TarjetasDineroElectr', 'TarjetaDineroEl, ClientId', '''7519359713648047'', ''-1'''
EXEC SampleData_Alta 'TarjetasDineroElectr', 'TarjetaDineroEl, ClientId', '''7519359713648048'', ''-1'''
EXEC SampleData_Alta 'ePoliza', 'CveBusqueda1, CveBusqueda2, Estatus, CveCtaContable, CveDepartamento, EstatusDet, ReferenciaMovto, FechaPoliza, FechaMovto, FolioPoliza, NumPoliza, IdCapturaContable, NumMovimiento, Cargo, Credito, NumReferencia, ReferPoliza, MesProceso, AnioProceso', '''FAC'', ''FAC'', ''P'', ''7519359713648045'', ''50'', 0, ''SALDO INICIAL'', GETDATE(), GETDATE(), 1, 0, 1, 1, 0, 1000, 0, '''', MONTH(GETDATE()), YEAR(GETDATE())'
DROP PROCEDURE SampleData_Alta
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'CLS_ProjectVariableInfo')
    CREATE TABLE CLS_ProjectVariableInfo (Id int IDENTITY(1,1) PRIMARY KEY, Program nvarchar(max), Section nvarchar(max), Name nvarchar(max), NumeroValue decimal(18,4))
INSERT INTO CLS_ProjectVariableInfo (Program, Section, Name, NumeroValue) VALUES ('Polizas', 'Polizas', 'MesProceso', MONTH(GETDATE()))
INSERT INTO CLS_ProjectVariableInfo (Program, Section, Name, NumeroValue) VALUES ('Polizas', 'Polizas', 'AnioProceso', YEAR(GETDATE()))
