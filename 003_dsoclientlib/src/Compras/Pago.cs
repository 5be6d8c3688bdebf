/*
 * Runs a Steam microtransaction purchase for the game client and records it with a back-office
 * service. GenerarTransaccion first checks that a process with the configured name is running,
 * then blocks on the async flow. That flow gets an order id from the office using the token,
 * starts the transaction with Steam InitTxn, finalizes it with FinalizeTxn (retrying while Steam
 * reports error code 5), then posts the outcome to the office update endpoint. Each outcome is
 * returned as a JSON-serialized respuestalib. CONST holds the URLs, read from app settings with
 * defaults, and the process name, which CambiarNombreDeProceso overwrites for all later calls.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Diagnostics;
using System.Net.Http;
using System.Threading.Tasks;
using Newtonsoft.Json;
using System.Net;
using System.Threading;
using System.Text;


namespace dso_client_lib.Compras
{
    /// <summary>
    /// Result returned to callers as JSON: resultado is 0 on completion; 1 when Steam start or
    /// finalize fails or the save fails; 2 when the client isn't running, the token is rejected or
    /// an exception occurs. ordenid is 0 whenever no office order id was obtained.
    /// </summary>
    class respuestalib 
    {
        public int resultado { get; set; }
        public string mensaje { get; set; }
        public int ordenid { get; set; }

        public respuestalib(int resultado, string mensaje, int ordenid)
        {
            this.resultado = resultado;
            this.mensaje = mensaje;
            this.ordenid = ordenid;

        }

    }

    /// <summary>
    /// The URLs are read from appSettings on each access and fall back to built-in defaults when
    /// the key is absent; DSOProceso is a mutable static shared by all callers.
    /// </summary>
    class CONST
    {
        public static string SteamURL => ConfigurationManager.AppSettings["dso_client_lib.SteamURL"] ?? "https://partner.steam-api.com/ISteamMicroTxn";
        public static string DSOProceso = "DarkStory";
        public static string BWOficina => ConfigurationManager.AppSettings["dso_client_lib.BWOficina"] ?? "https://office.example/main/office/api/steam/dso";
    }

    /// <summary>
    /// Shape of the Steam JSON reply: response.result is "OK" on success, Params carries orderid
    /// and transid, and error carries the failure code and text.
    /// </summary>
    class RespuestaSteam
    {
        public Response response { get; set; }
    }

    public class Params
    {
        public int orderid { get; set; }
        public long transid { get; set; }
    }

    public class Error
    {
        public int errorcode { get; set; }
        public string errordesc { get; set; }
    }

    public class Response
    {
        public string result { get; set; }
        public Params Params { get; set; }
        public Error error { get; set; }
    }

    class RespuestaOficina
    {
        public int code { get; set; }
        /// <summary>
        /// Nullable because the office reply may omit the order id; generarTransaccion treats null
        /// as 0.
        /// </summary>
        public int? data { get; set; }
        public string message { get; set; }
        public int state { get; set; }
    }

    public class TiendaSteam
    {
        /// <summary>
        /// Changes the process name checked by every later GenerarTransaccion call in the process.
        /// </summary>
        public static void CambiarNombreDeProceso(string NuevoNombre)
        {
            CONST.DSOProceso = NuevoNombre;
        }

        /// <summary>
        /// Synchronous entry point that blocks the calling thread until the whole purchase flow
        /// finishes; the token is forwarded as a string.
        /// </summary>
        public static string GenerarTransaccion(string key, int token, string steamID, string nickname, int productoID, string productoNombre, int productoCantidad, int productoPrecio)
        {
            // The check runs before any network call, so no order id is requested when the game
            // isn't running.
            if (!VerificarEstadoDeJuego()) return JsonConvert.SerializeObject(new respuestalib(2, "The DarkStory client is not running.", 0)); 
         
            Task<string> response = generarTransaccion( key, token.ToString(), steamID, nickname, productoID, productoNombre, productoCantidad, productoPrecio);

            // Exceptions inside generarTransaccion are caught there, so Result normally holds the
            // JSON string rather than throwing.
            response.Wait();

            return response.Result;
        }

        /// <summary>
        /// The calls must run in this order: office order id, Steam InitTxn with that id,
        /// FinalizeTxn with the order id Steam echoes back, then the office save.
        /// </summary>
        static async Task<string> generarTransaccion(string key, string token, string steamID, string nickname, int productoID, string productoNombre, int productoCantidad, int productoPrecio)
        {
            try
            {

                RespuestaOficina orden = await ObtenerOrdenID(token);

                // The office signals success only through its message text, compared
                // case-insensitively.
                if (orden.message.ToString().ToLower() != "request completed") return JsonConvert.SerializeObject(new respuestalib(2, "Invalid Token", 0));

                // A missing data field yields order id 0, which is then sent to Steam as-is.
                int ordenID = orden.data ?? default(int);

                RespuestaSteam transaccion = await CrearTransaccionSteam(key, steamID, ordenID, productoID, productoNombre, productoCantidad, productoPrecio);

                // An InitTxn failure returns before finalize or saving, so the office order is not
                // updated.
                if (transaccion.response.result != "OK")
                    return JsonConvert.SerializeObject(new respuestalib((int)1, "Transaction could not be initialized", ordenID));

                // Finalize uses the orderid returned in Steam's params, not the local ordenID.
                RespuestaSteam TempTransaccion =  await TerminarTransaccionSteam(key, transaccion.response.Params.orderid);

                // Retries while Steam reports error code 5, sleeping two seconds each time with no
                // attempt limit; any other error code or a missing error object ends the loop.
                while (TempTransaccion.response.error != null && TempTransaccion.response.error.errorcode == 5)
                {
                    Thread.Sleep(2000);
                    TempTransaccion = await TerminarTransaccionSteam(key, transaccion.response.Params.orderid);
                    if (TempTransaccion.response.result == "OK")
                    {
                        break;
                    }
                }
                // The office record is written whether finalize succeeded or failed, so failed
                // purchases are stored with status 2.
                RespuestaOficina guardado = await GuardarOrdenEnOficina(token, steamID, ordenID, TempTransaccion, nickname, productoID, productoCantidad, productoPrecio);

                if (guardado.message.ToString().ToLower() != "request completed")
                    return JsonConvert.SerializeObject(new respuestalib(1, "Transaction could not be saved in our database", ordenID));

                // The finalize outcome decides the final code only after the save has succeeded.
                if (TempTransaccion.response.result == "OK") return JsonConvert.SerializeObject(new respuestalib(0, "Transaction Complete", ordenID));

                // If Steam returned a non-OK result with no error object, GuardarOrdenEnOficina
                // has already filled in code 0 and an empty description, so the message is empty
                // rather than a null dereference.
                return JsonConvert.SerializeObject(new respuestalib((int)1, TempTransaccion.response.error.errordesc, ordenID));

            }
            catch (Exception e) {
                // Any exception, including network failures or missing fields in a reply, is
                // reported as resultado 2 with the full exception text and order id 0.
                return JsonConvert.SerializeObject(new respuestalib((int)2, e.ToString(), 0));
            }
            
        }

        /// <summary>
        /// Returns true when at least one process with the configured name exists, regardless of
        /// which user or session owns it.
        /// </summary>
        static bool VerificarEstadoDeJuego()
        {
            Process[] DarkStory = Process.GetProcessesByName(CONST.DSOProceso);

            if (DarkStory.Length == 0) return false;

            else return true;
        }

        /// <summary>
        /// Sends a single line item (itemcount 1, index 0) in USD with English text; productoPrecio
        /// is passed through unchanged as amount[0].
        /// </summary>
        static async Task<RespuestaSteam> CrearTransaccionSteam(string key, string steamID, int ordenID, int productoID, string productoNombre, int productoCantidad, int productoPrecio)
        {
            var client = new HttpClient();

            // Sets a process-wide certificate policy that accepts a server certificate only when
            // no problem was reported.
            ServicePointManager.CertificatePolicy = new MyPolicy();

            

            var values = new Dictionary<string, string>
            {
                { "key", key},
                { "orderid", ordenID.ToString()},
                { "steamid", steamID},
                { "appid", "YOUR_STEAM_APP_ID"},
                { "itemcount", "1"},
                { "language", "en"},
                { "currency", "USD"},
                { "itemid[0]", productoID.ToString()},
                { "qty[0]", productoCantidad.ToString()},
                { "amount[0]", productoPrecio.ToString()},
                { "description[0]", productoNombre}
            };

            

            var content = new FormUrlEncodedContent(values);

            // The HTTP status isn't checked, so the body is parsed whatever the status code.
            HttpResponseMessage result = await client.PostAsync(CONST.SteamURL + "/InitTxn/v3/", content);

            var responseString = await result.Content.ReadAsStringAsync();
            RespuestaSteam response = JsonConvert.DeserializeObject<RespuestaSteam>(responseString);

            return response;

        }

        /// <summary>
        /// Queries QueryTxn v2 by GET with the parameters in the query string, so the form content
        /// built below isn't sent; returns the raw JSON body.
        /// </summary>
        static async Task<string> ChequearStatus(int ordenID)
        {
            var client = new HttpClient();

            ServicePointManager.CertificatePolicy = new MyPolicy();


            var values = new Dictionary<string, string>
            {
                { "key", "YOUR_STEAM_PUBLISHER_KEY"},
                { "orderid", ordenID.ToString()},
                { "appid", "YOUR_STEAM_APP_ID"}
            };



            var content = new FormUrlEncodedContent(values);

            HttpResponseMessage result = await client.GetAsync("https://partner.steam-api.com/ISteamMicroTxn/QueryTxn/v2/?key=YOUR_STEAM_PUBLISHER_KEY&appid=YOUR_STEAM_APP_ID&orderid="+ordenID.ToString() );

            var responseString = await result.Content.ReadAsStringAsync();

            return responseString;

        }

        /// <summary>
        /// Calls FinalizeTxn v2 for the given Steam order id and parses the reply into the same
        /// RespuestaSteam shape as InitTxn.
        /// </summary>
        static async Task<RespuestaSteam> TerminarTransaccionSteam(string key, int ordenID)
        {
            var client = new HttpClient();

            ServicePointManager.CertificatePolicy = new MyPolicy();


            var values = new Dictionary<string, string>
            {
                { "key", key},
                { "orderid", ordenID.ToString()},
                { "appid", "YOUR_STEAM_APP_ID"}
            };



            var content = new FormUrlEncodedContent(values);

            HttpResponseMessage result = await client.PostAsync(CONST.SteamURL + "/FinalizeTxn/v2/", content);

            RespuestaSteam response = JsonConvert.DeserializeObject<RespuestaSteam>(await result.Content.ReadAsStringAsync());

            return response;

        }

        /// <summary>
        /// Asks the office for a new order id by posting the token; the data field of the reply
        /// holds the id.
        /// </summary>
        static async Task<RespuestaOficina> ObtenerOrdenID(string token)
        {
            var client = new HttpClient();

            var values = new Dictionary<string, string>
            {
                { "orderId", "1"},
                { "token", token }
            };

            var content = new FormUrlEncodedContent(values);

            HttpResponseMessage result = await client.PostAsync(CONST.BWOficina + "/open/orderid", content);

            string response = await result.Content.ReadAsStringAsync();

            return JsonConvert.DeserializeObject<RespuestaOficina>(response);

        }

        /// <summary>
        /// Updates the office order with the Steam outcome: status 1 when result is OK, otherwise
        /// 2, plus the error code, description and transid.
        /// </summary>
        static async Task<RespuestaOficina> GuardarOrdenEnOficina(string token, string steamID, int ordenID, RespuestaSteam respuesta, string nickname, int productoID, int productoCantidad, int productoPrecio)
        {

            var client = new HttpClient();

            // Mutates the caller's reply object so the error fields always have values when the
            // form is built.
            if (respuesta.response.error == null)
            {
                respuesta.response.error = new Error() { errorcode = 0, errordesc = "" };
            }

            var values = new Dictionary<string, string>
            {
                { "status", respuesta.response.result == "OK" ? "1" : "2" },
                { "error_code",  respuesta.response.error.errorcode.ToString()},             
                { "transid", respuesta.response.Params.transid.ToString()},
                { "error_desc",  respuesta.response.error.errordesc},
                { "steamid", steamID },
                { "username", nickname},
                {"estado","1" },
                {"objetoId", productoID.ToString() },
                {"cantidad", productoCantidad.ToString() },
                {"precio_total", productoPrecio.ToString() },
                { "token", token }
            };

            var content = new FormUrlEncodedContent(values);

            // The order id goes into the path; for example, order 42 posts to the office base URL
            // plus /update/orderid/42.
            HttpResponseMessage result = await client.PostAsync(string.Format("{0}/update/orderid/{1}", CONST.BWOficina, ordenID), content);

            string response = await result.Content.ReadAsStringAsync();

            return JsonConvert.DeserializeObject<RespuestaOficina>(response);

        }


        /// <summary>
        /// Encodes the text as UTF-8 bytes, then as Base64; for example, "ab" becomes "YWI=".
        /// </summary>
        static string Base64Encode(string plainText)
        {
            var plainTextBytes = System.Text.Encoding.UTF8.GetBytes(plainText);
            return System.Convert.ToBase64String(plainTextBytes);
        }
    }
}
