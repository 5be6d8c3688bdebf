using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using dso_client_lib.Compras;
using Newtonsoft.Json.Linq;
using WebStandIn;
using Xunit;

public class TiendaSteamTests : IDisposable
{
    readonly string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName;
    readonly StandIn standIn;
    readonly string url;

    // Each test gets its own web stand-in on a free port.
    public TiendaSteamTests()
    {
        standIn = new StandIn(folder);
        // The value returned by Start becomes the port in the base URL that Buy writes into the
        // config.
        url = "http://127.0.0.1:" + standIn.Start(0);
    }

    public void Dispose()
    {
        standIn.Stop();
        Directory.Delete(folder, true);
    }

    // Runs the purchase as a host app whose config file points the library at the stand-in;
    // this test process stands for the running game.
    JObject Buy()
    {
        var config = Path.Combine(folder, "host.config");
        File.WriteAllText(config, "<configuration><appSettings>"
            + $"<add key='dso_client_lib.SteamURL' value='{url}/ISteamMicroTxn' />"
            + $"<add key='dso_client_lib.BWOficina' value='{url}/main/office/api/steam/dso' />"
            + "</appSettings></configuration>");
        // App settings come from the domain's configuration file, so a new domain with
        // ConfigurationFile set lets the library see these URLs; the shared ApplicationBase lets
        // it load the same assemblies.
        var host = AppDomain.CreateDomain("host", null, new AppDomainSetup { ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, ConfigurationFile = config });
        try
        {
            // Buyer derives from MarshalByRefObject, so Buy runs inside the host domain and only
            // the JSON string crosses back.
            var buyer = (Buyer)host.CreateInstanceAndUnwrap(typeof(Buyer).Assembly.FullName, typeof(Buyer).FullName);
            return JObject.Parse(buyer.Buy(Process.GetCurrentProcess().ProcessName));
        }
        finally
        {
            // Unloading in finally drops the host domain, and any static library state in it, even
            // when the call throws.
            AppDomain.Unload(host);
        }
    }

    public class Buyer : MarshalByRefObject
    {
        public string Buy(string game)
        {
            TiendaSteam.CambiarNombreDeProceso(game);
            return TiendaSteam.GenerarTransaccion("key", 1, "765", "nick", 3, "Gold", 1, 100);
        }
    }

    [Fact]
    public void PurchaseWithoutTheGameRunningAnswersNotRunning()
    {
        // This runs in the test's own domain without the host config.
        TiendaSteam.CambiarNombreDeProceso("no-such-process-here");
        var result = JObject.Parse(TiendaSteam.GenerarTransaccion("key", 1, "765", "nick", 3, "Gold", 1, 100));
        Assert.Equal(2, (int)result["resultado"]);
        Assert.Equal(0, (int)result["ordenid"]);
    }

    [Fact]
    public void UnpaidPurchaseAnswersNotPaidWithItsOrder()
    {
        var result = Buy();
        Assert.Equal(1, (int)result["resultado"]);
        Assert.Equal("Transaction could not be initialized", (string)result["mensaje"]);
        Assert.Equal(1, (int)result["ordenid"]);
    }

    [Fact]
    public void PaidPurchaseCompletesAndIsSavedAtTheBackOffice()
    {
        standIn.Paid = true;
        var result = Buy();
        Assert.Equal(0, (int)result["resultado"]);
        Assert.Equal("Transaction Complete", (string)result["mensaje"]);
        Assert.Contains("update 1 status=1&", File.ReadAllText(Path.Combine(folder, "orders.txt")));
    }
}
