using dso_client_lib.Compras;
using Newtonsoft.Json.Linq;
using Xunit;

public class TiendaSteamTests
{
    [Fact]
    public void PurchaseWithoutTheGameRunningAnswersNotRunning()
    {
        TiendaSteam.CambiarNombreDeProceso("no-such-process-here");
        var result = JObject.Parse(TiendaSteam.GenerarTransaccion("key", 1, "765", "nick", 3, "Gold", 1, 100));
        Assert.Equal(2, (int)result["resultado"]);
        Assert.Equal(0, (int)result["ordenid"]);
    }
}
