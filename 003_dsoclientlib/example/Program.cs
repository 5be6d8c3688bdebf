// Calls dso_client_lib's Steam purchase the way the client does, against the web stand-in
// (App.config points the library there), and prints the JSON results.
using System;
using System.Diagnostics;
using dso_client_lib.Compras;

class Program
{
    static void Main()
    {
        // This process stands for the running game, so the purchase goes on to Steam: the stand-in answers unpaid (1).
        TiendaSteam.CambiarNombreDeProceso(Process.GetCurrentProcess().ProcessName);
        Console.WriteLine(TiendaSteam.GenerarTransaccion("publisher-key", 42, "76561190000000001", "player", 3, "Gold pack", 1, 250));

        // No game process of this name: the purchase does not start (2).
        TiendaSteam.CambiarNombreDeProceso("no-game-process");
        Console.WriteLine(TiendaSteam.GenerarTransaccion("publisher-key", 42, "76561190000000001", "player", 3, "Gold pack", 1, 250));
    }
}
