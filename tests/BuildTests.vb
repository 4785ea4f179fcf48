Imports Xunit

Public Class BuildTests
  <Fact>
  Public Sub ProxyHasTheServiceContract()
    Dim contract = GetType(LORVAVEX.MINETRA.Satelites.DineroElectronico.DineroElectronico.Web.IDineroElectronicoService)
    Assert.True(contract.IsInterface)
  End Sub
End Class
