// Stand-in for the factory's MES server: serves the sixteen endpoints that MesLib calls on the
// loopback address, answering from mes-data.json and from what was uploaded to it.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using Newtonsoft.Json.Linq;

namespace MesServer
{
    public class Program
    {
        private readonly JObject data;
        // front covers in production, by code: the loading record, and "NG" once a station reports it
        private readonly Dictionary<string, JObject> covers = new Dictionary<string, JObject>();
        private readonly Dictionary<string, JObject> plasma = new Dictionary<string, JObject>();

        private Program(JObject data)
        {
            this.data = data;
        }

        public static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8082;
            Start(port);
            Console.WriteLine("MES stand-in on http://127.0.0.1:" + port + "/");
            Thread.Sleep(Timeout.Infinite);
        }

        public static HttpListener Start(int port)
        {
            string file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mes-data.json");
            var server = new Program(JObject.Parse(File.ReadAllText(file)));
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            new Thread(() => server.Serve(listener)) { IsBackground = true }.Start();
            return listener;
        }

        private void Serve(HttpListener listener)
        {
            while (listener.IsListening)
            {
                HttpListenerContext context;
                try { context = listener.GetContext(); } catch (Exception) { return; }
                string body = new StreamReader(context.Request.InputStream, Encoding.UTF8).ReadToEnd();
                JObject reply = Answer(context.Request.Url.AbsolutePath, context.Request.QueryString, body);
                if (reply == null) context.Response.StatusCode = 404;
                byte[] bytes = Encoding.UTF8.GetBytes(reply == null ? "" : reply.ToString());
                context.Response.ContentType = "application/json; charset=utf-8";
                context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                context.Response.Close();
            }
        }

        private static JObject Reply(int state, string message, string value = null)
        {
            return new JObject { ["state"] = state, ["message"] = message, ["data"] = value };
        }

        private static JObject Lookup(JObject table, string code, string what)
        {
            string name = (string)table[code ?? ""];
            return name == null ? Reply(1, "unknown " + what + ": " + code) : Reply(0, "OK", name);
        }

        private JObject Answer(string path, NameValueCollection query, string body)
        {
            JObject order = (JObject)data["WorkOrder"];
            switch (path)
            {
                case "/Wise/Login/GetEmployee":
                    return Lookup((JObject)data["Employees"], body.Trim(), "employee");
                case "/GetWorkOrderInfr":
                    var current = new JObject { ["WorkOrderID"] = order["WorkOrderID"], ["WorkOrderNo"] = order["WorkOrderNo"] };
                    return Reply(0, "OK", current.ToString(Newtonsoft.Json.Formatting.None));
                case "/GetIsBOM":
                    bool inBom = query["workorder"] == (string)order["WorkOrderNo"]
                        && ((JArray)order["Bom"]).Values<string>().Contains(query["MatCode"]);
                    return inBom ? Reply(0, "OK") : Reply(1, query["MatCode"] + " is not in the BOM of " + query["workorder"]);
                case "/GetProductionLine":
                    return Lookup((JObject)data["Lines"], query["LineCode"], "production line");
                case "/GetEquipmentInfr":
                    return Lookup((JObject)data["Equipment"], query["EquipmentCode"], "equipment");
                case "/CheckHitscrews":
                case "/CheckAAworkstation":
                case "/CheckThermocuring":
                case "/CheckUVglue":
                    return Check(query["FrontCoverCode"]);
            }
            if (body.Length == 0) return null;
            JObject record = JObject.Parse(body);
            string cover = (string)record["FrontCoverCode"];
            switch (path)
            {
                case "/SetLoadMaterial":
                    if (string.IsNullOrEmpty(cover)) return Reply(1, "FrontCoverCode is empty");
                    if (covers.ContainsKey(cover)) return Reply(1, cover + " is already in production");
                    covers[cover] = record;
                    return Reply(0, cover + " loaded");
                case "/SetLoadMaterialByblanking":
                    if (cover == null || !covers.Remove(cover)) return Reply(1, cover + " is not in production");
                    return Reply(0, cover + " unloaded");
                case "/SetHitscrews":
                case "/SetAAworkstation":
                case "/SetThermocuring":
                case "/SetUVglue":
                    if (cover == null || !covers.ContainsKey(cover)) return Reply(1, cover + " is not in production");
                    if ((string)record["IS_OK"] != "1") covers[cover]["NG"] = path.Substring(4);
                    return Reply(0, path.Substring(4) + " recorded for " + cover);
                case "/SetPlasmaTest":
                    string module = (string)record["BarItemCode"];
                    if (string.IsNullOrEmpty(module)) return Reply(1, "BarItemCode is empty");
                    plasma[module] = record;
                    return Reply(0, "plasma cleaning recorded for " + module);
            }
            return null;
        }

        private JObject Check(string cover)
        {
            if (cover == null || !covers.ContainsKey(cover)) return Reply(1, cover + " is not in production");
            string ng = (string)covers[cover]["NG"];
            return ng == null ? Reply(0, "OK") : Reply(1, cover + " is NG at " + ng);
        }
    }
}
