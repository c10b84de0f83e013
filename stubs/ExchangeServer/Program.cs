// Stand-in for the exchange web service (licensing, subscriptions, e-shop, tile shop, updates)
// and the plain licensing addresses that the script (006_VeldaRix) and 004 call. It listens on
// 127.0.0.1 only and answers the SOAP operations of the QuoExchangeService and vaucher.Service
// proxies in their own document/literal format. As a licence server it always refuses
// (activation, login, subscriptions, deactivation, disk ids, vouchers); as a billing service it
// answers unpaid (EShopURL, AddToCart lead to its own unpaid cart page); CheckForUpdates answers
// "no update"; GetMapTilesData answers from TilePrices.txt. The tile shop's data
// (tileshop/<id>/bodies.zip, the same for every shop id) is the zip of its TileShop folder.
// Start: mono ExchangeServer.exe [port]   (default port 8731)
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace ExchangeServer
{
    public sealed class Server : IDisposable
    {
        const string ExchangeNs = "https://exchange.braririo.com/";
        const string VoucherNs = "http://tempuri.org/";
        const string Refused = "Refused: no licence is held for this account on this server.";
        static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        static readonly XNamespace Xsi = "http://www.w3.org/2001/XMLSchema-instance";

        readonly HttpListener _listener = new HttpListener();
        readonly Dictionary<string, string> _tilePrices;
        public string BaseUrl { get; }

        public Server(int port, string tilePricesFile)
        {
            BaseUrl = "http://127.0.0.1:" + port + "/";
            _tilePrices = ReadTilePrices(tilePricesFile);
            _listener.Prefixes.Add(BaseUrl);
        }

        static Dictionary<string, string> ReadTilePrices(string file)
        {
            var prices = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            if (!File.Exists(file)) return prices;
            foreach (var line in File.ReadAllLines(file))
            {
                var t = line.Trim();
                if (t == "" || t.StartsWith("#")) continue;
                var i = t.IndexOf(';');
                if (i > 0) prices[t.Substring(0, i)] = t.Substring(i + 1);
            }
            return prices;
        }

        public void Start()
        {
            _listener.Start();
            _listener.BeginGetContext(OnContext, null);
        }

        public void Dispose()
        {
            try { _listener.Stop(); _listener.Close(); } catch (ObjectDisposedException) { }
        }

        void OnContext(IAsyncResult ar)
        {
            HttpListenerContext ctx;
            try { ctx = _listener.EndGetContext(ar); }
            catch (Exception) { return; }
            try { _listener.BeginGetContext(OnContext, null); } catch (Exception) { }
            try { Answer(ctx); }
            catch (Exception e) { Write(ctx.Response, 500, "text/plain", e.Message); }
        }

        void Answer(HttpListenerContext ctx)
        {
            var req = ctx.Request;
            string body;
            using (var r = new StreamReader(req.InputStream, req.ContentEncoding ?? Encoding.UTF8)) body = r.ReadToEnd();
            var path = req.Url.AbsolutePath.ToLowerInvariant();
            Console.WriteLine("{0} {1} {2}", req.HttpMethod, req.Url.PathAndQuery, req.Headers["SOAPAction"] ?? "");

            if (req.HttpMethod == "POST" && (req.ContentType ?? "").Contains("xml"))
            {
                var env = XDocument.Parse(body);
                var op = env.Root.Element(Soap + "Body").Elements().First();
                Write(ctx.Response, 200, "text/xml; charset=utf-8", Envelope(op).ToString(SaveOptions.DisableFormatting));
            }
            else if (path.EndsWith("/software-service"))      // CheckAccountActive: no active account
                Write(ctx.Response, 200, "application/json", "false");
            else if (path.EndsWith("/getdiskids") || path.EndsWith("/gettool"))
                Write(ctx.Response, 200, "text/plain", "ERROR: " + Refused);
            else if (path.StartsWith("/cart") || path.StartsWith("/shop"))
                Write(ctx.Response, 200, "text/html", "<html><body><h1>Order not paid</h1><p>Items: "
                    + WebUtility.HtmlEncode(req.QueryString["items"] ?? "") + "</p><p>Payment: unpaid. Nothing is charged or unlocked.</p></body></html>");
            else if (path.Contains("/tileshop/") && path.EndsWith("/bodies.zip"))
                WriteZip(ctx.Response, Path.Combine(Path.GetDirectoryName(typeof(Server).Assembly.Location), "TileShop"));
            else if (path.StartsWith("/special"))
                Write(ctx.Response, 200, "text/html", "<html><body><h1>Special offers</h1><p>No offers on this server.</p></body></html>");
            else                                               // the connection check
                Write(ctx.Response, 200, "text/plain", "OK");
        }

        XElement Envelope(XElement op)
        {
            XNamespace ns = op.Name.Namespace;
            string name = op.Name.LocalName;
            string Arg(string n) => (string)op.Element(ns + n) ?? "";
            var items = new List<object>();
            void Result(object value) => items.Add(value == null ? new XElement(ns + (name + "Result"), new XAttribute(Xsi + "nil", true)) : new XElement(ns + (name + "Result"), value));
            void Out(string n, object value) => items.Add(new XElement(ns + n, value));

            switch (name)
            {
                case "CheckForUpdates": Result(""); Out("intStatus", 1); Out("strErrorDescription", ""); break;
                case "EShopURL": Result(BaseUrl + "shop?state=unpaid"); Out("intStatus", 1); Out("strErrorDescription", ""); break;
                case "AddToCart":
                    Result(BaseUrl + "cart?state=unpaid&items=" + Uri.EscapeDataString(Arg("strProductarray")));
                    Out("intStatus", 1); Out("strErrorDescription", ""); break;
                case "GetMapTilesData":
                    if (_tilePrices.TryGetValue(Arg("strUniquename"), out var price)) { Result(price); Out("intStatus", 1); Out("strErrorDescription", ""); }
                    else { Result(""); Out("intStatus", 0); Out("strErrorDescription", "Unknown map: " + Arg("strUniquename")); }
                    break;
                case "HelloWorld": Result("Hello World"); Out("strVariabla", Arg("strVariabla")); break;
                case "Activate": Result(null); Out("status", 0); Out("error", Refused); break;
                case "LoginXT":
                case "GetSubscriptionData":
                case "GetSubscriptionDataXT": Result(null); Out("intStatus", 0); Out("strErrorDescription", Refused); break;
                case "GetDevicesForUser": Result(null); Out("intStatus", 0); Out("strErrorDescription", Refused); break;
                case "Deactivate":
                case "CheckSyncFilesFlag":
                case "SetSyncFilesFlag":
                case "PushSyncFile":
                case "MobilePushSyncFile":
                case "PushGpx": Result(false); Out("error", Refused); break;
                case "PullSyncFile":
                case "GetGpxList": Result(false); Out("error", Refused); break;
                case "CheckDiskID": Result(false); break;
                case "SynchroniseDiskIDs": Result(""); break;
                case "SynchroniseDiskIDsEx": Result(false); Out("output", ""); Out("error", Refused); break;
                case "ForgotPassword": Result(false); Out("message", Refused); break;
                case "DeleteGpx": break;
                case "UseVaucherCode":                               // vaucher.Service: the result element is "status"
                    items.Add(new XElement(ns + "status", 0)); Out("errDesc", "Refused: the voucher is not valid."); Out("numberOfLeftActivations", 0); break;
                default:
                    return new XElement(Soap + "Envelope", new XElement(Soap + "Body",
                        new XElement(Soap + "Fault", new XElement("faultcode", "soap:Client"), new XElement("faultstring", "Unknown operation " + name))));
            }
            return new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", Soap), new XAttribute(XNamespace.Xmlns + "xsi", Xsi),
                new XElement(Soap + "Body", new XElement(ns + (name + "Response"), items)));
        }

        static void WriteZip(HttpListenerResponse resp, string folder)
        {
            var ms = new MemoryStream();
            using (var zip = new ZipArchive(ms, ZipArchiveMode.Create, true))
                foreach (var file in Directory.GetFiles(folder))
                    zip.CreateEntryFromFile(file, Path.GetFileName(file));
            Write(resp, 200, "application/zip", ms.ToArray());
        }

        static void Write(HttpListenerResponse resp, int code, string type, string text)
        {
            Write(resp, code, type, Encoding.UTF8.GetBytes(text));
        }

        static void Write(HttpListenerResponse resp, int code, string type, byte[] bytes)
        {
            resp.StatusCode = code;
            resp.ContentType = type;
            resp.ContentLength64 = bytes.Length;
            resp.OutputStream.Write(bytes, 0, bytes.Length);
            resp.Close();
        }
    }

    static class Program
    {
        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0], CultureInfo.InvariantCulture) : 8731;
            var prices = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TilePrices.txt");
            using (var server = new Server(port, prices))
            {
                server.Start();
                Console.WriteLine("Exchange stand-in listening on " + server.BaseUrl + " (Ctrl+C or Enter ends it)");
                if (Console.ReadLine() == null) System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite);
            }
        }
    }
}
