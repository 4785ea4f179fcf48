-- Sample data of the electronic-money database, as the card issuer's screens would enter it:
-- two merchants for deposits (one only for referenced deposits) and the cards' accounts.
-- Run after 003_…/src/Database/DineroElectronico.sql.
INSERT INTO eBancoDeposito (num_doc, Nombre, depositosReferenciados) VALUES (1, 'Banco del Centro', 0)
INSERT INTO eBancoDeposito (num_doc, Nombre, depositosReferenciados) VALUES (2, 'Depósitos referenciados', 1)
INSERT INTO eBancoDeposito (num_doc, Nombre, depositosReferenciados) VALUES (3, 'Caja Recepción', 0)
INSERT INTO eTarjeta (num_doc, NoTarjeta, IdCuenta) VALUES (1, '7519359713648045', 101)
INSERT INTO eTarjeta (num_doc, NoTarjeta, IdCuenta) VALUES (2, '7519359713648046', 102)
