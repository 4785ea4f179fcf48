CREATE TRIGGER tr_altaSocio ON eClient
AFTER INSERT
AS
BEGIN
    SET NOCOUNT ON
    -- Each new holder takes his card out of the pool (dbenc113, book TarjetasDineroElectr).
    UPDATE T SET T.ClientId = CONVERT(nvarchar(255), I.num_doc), T.actualizado = 1
    FROM dbenc113 T INNER JOIN inserted I ON T.TarjetaDineroEl = I.Tarjeta
    WHERE T.num_doc > 0 AND I.num_doc > 0
END
