CREATE FUNCTION fnt_SALDO_DineroElectronico (@CUENTA nvarchar(50))
RETURNS decimal(18,4)
AS
BEGIN
    -- The balance of an account: its credits less its charges in ePoliza.
    RETURN (SELECT ISNULL(SUM(Credito), 0) - ISNULL(SUM(Cargo), 0) FROM ePoliza WHERE CveCtaContable = @CUENTA AND num_doc > 0)
END
