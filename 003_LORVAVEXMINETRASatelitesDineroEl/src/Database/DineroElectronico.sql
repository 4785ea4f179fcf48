-- Schema of the electronic-money database (the one that option AB configures and option AA
-- writes): cards, their movements, the banks/merchants of deposits and the folio register.
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'dbCONF_BLOQ')
    CREATE TABLE dbCONF_BLOQ (cve_bloq int PRIMARY KEY, des_bloq nvarchar(100) NOT NULL, FOL_ACT int NOT NULL DEFAULT 0)
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'eTarjeta')
    CREATE TABLE eTarjeta (cve_enc int IDENTITY(1,1) PRIMARY KEY, num_doc int, NoTarjeta nvarchar(16) NOT NULL, IdCuenta int NOT NULL)
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'eBancoDeposito')
    CREATE TABLE eBancoDeposito (cve_enc int IDENTITY(1,1) PRIMARY KEY, num_doc int, Nombre nvarchar(100) NOT NULL, depositosReferenciados bit)
IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'eMovimiento')
    CREATE TABLE eMovimiento (cve_enc int IDENTITY(1,1) PRIMARY KEY, cve_bloq int, num_doc int, fha_alta datetime, usuario nvarchar(50),
        actualizado bit, numdocpadre int, blqpadre int, cont_enc int, referencia nvarchar(100), idCuenta int, Deposito money, IdBancoDeposito int)
IF NOT EXISTS (SELECT * FROM dbCONF_BLOQ WHERE des_bloq = 'eMovimiento')
    INSERT INTO dbCONF_BLOQ (cve_bloq, des_bloq, FOL_ACT) VALUES (33, 'eMovimiento', 0)
