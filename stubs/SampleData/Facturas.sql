-- Sample data of the ERP's system database: two invoices as the interfaces would have imported
-- them into FacturaEncabezado, the input of option AC. Run after
-- 002_…/src/Database/Interfaces.sql, which creates the interface tables.
INSERT INTO FacturaEncabezado (TipoDocumento, Serie, NoFacturaFolio, Fecha, ReceptorRazonSocial, SubTotal, DescuentoImporte, IvaImporte, IshImporte, TotalFactura)
VALUES ('Factura', 'HOT', '1001', '2026-12-01', 'Ana Pérez', 1000, 0, 160, 30, 1190)
INSERT INTO FacturaEncabezado (TipoDocumento, Serie, NoFacturaFolio, Fecha, ReceptorRazonSocial, SubTotal, DescuentoImporte, IvaImporte, IshImporte, TotalFactura)
VALUES ('Factura', 'HOT', '1002', '2026-12-02', 'Luis Gómez', 500, 50, 72, 13.5, 535.5)
