// Stand-in for the two SOAP services that the suite calls, the cynenia service and the TOD
// (commissioning) service, on this machine: document/literal SOAP in the clients' XML namespaces,
// each request answered from what earlier requests did and from a small data file.
// Usage: mono Service.exe <port> <data file> [update cab]
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Xml.Linq;

class Service
{
    static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";

    class Uld
    {
        public XElement Opened;
        public List<string> Items = new List<string>();
        public bool Closed;
    }

    static XElement data;
    static string updateCab;
    static readonly Dictionary<string, Uld> ulds = new Dictionary<string, Uld>();

    static void Main(string[] args)
    {
        data = XElement.Load(args[1]);
        updateCab = args.Length > 2 ? args[2] : null;
        HttpListener listener = new HttpListener();
        listener.Prefixes.Add("http://localhost:" + args[0] + "/");
        listener.Start();
        Console.WriteLine("Serving on port " + args[0]);
        while (true)
        {
            HttpListenerContext context = listener.GetContext();
            XElement body;
            try
            {
                XElement request = XDocument.Load(context.Request.InputStream).Root.Element(Soap + "Body").Elements().First();
                string operation = request.Name.LocalName.Replace("Request", "");
                body = new XElement(request.Name.Namespace + (operation + "Response"));
                string refusal = Answer(operation, request, body);
                body.AddFirst(new XElement(body.Name.Namespace + "success", refusal == null ? "true" : "false"));
                Console.WriteLine(operation + ": " + (refusal == null ? "success" : "refused, " + refusal));
                context.Response.StatusCode = 200;
            }
            catch (Exception e)
            {
                Console.WriteLine("fault: " + e.Message);
                body = new XElement(Soap + "Fault", new XElement("faultcode", "soap:Server"), new XElement("faultstring", e.Message));
                context.Response.StatusCode = 500;
            }
            context.Response.ContentType = "text/xml; charset=utf-8";
            new XDocument(new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", Soap), new XElement(Soap + "Body", body)))
                .Save(context.Response.OutputStream);
            context.Response.Close();
        }
    }

    static string Field(XElement e, string name)
    {
        return (string)e.Element(e.Name.Namespace + name);
    }

    static bool SameDate(XElement a, XElement b)
    {
        return new[] { "year", "month", "day" }.All(part => Field(a, part) == Field(b, part));
    }

    // Fills the reply's own elements; gives null on success, else why the request is refused.
    static string Answer(string operation, XElement request, XElement reply)
    {
        XNamespace ns = request.Name.Namespace;
        string location = Field(request, "location");
        IEnumerable<XElement> plans = data.Elements(data.Name.Namespace + "loadPlans").Where(p => Field(p, "location") == location);
        string seal = Field(request, operation.EndsWith("Uld2") ? "parentSeal" : "sealNumber");
        switch (operation)
        {
            case "Ping":
            case "WhseScan":
            case "Scan":
            case "XcpScan":
            case "ClearScan":
            case "WhseOutScan":
                return null;
            case "OpenUld":
                if (ulds.ContainsKey(seal) && !ulds[seal].Closed)
                    return Refuse(reply, "Seal " + seal + " is already open");
                ulds[seal] = new Uld { Opened = request };
                return null;
            case "AddToUld2":
            case "RemFromUld2":
            case "CloseUld":
            case "DeleteUld":
                if (!ulds.ContainsKey(seal))
                    return Refuse(reply, "Unknown seal " + seal);
                foreach (XElement item in request.Elements(ns + "events").Select(e => e.Element(ns + "item")))
                {
                    Console.WriteLine(operation + " " + seal + " " + item.Value);
                    if (operation == "AddToUld2") ulds[seal].Items.Add(item.Value);
                    else ulds[seal].Items.Remove(item.Value);
                }
                if (operation == "CloseUld") ulds[seal].Closed = true;
                if (operation == "DeleteUld") ulds.Remove(seal);
                return null;
            case "GetOpenUlds":
                foreach (Uld uld in ulds.Values.Where(u => !u.Closed && SameDate(u.Opened.Element(ns + "sortDate"), request.Element(ns + "sortDate"))))
                    reply.Add(new XElement(ns + "ulds", new[] { "mvmtNum", "loadChartId", "sortDate", "sortType", "uldNumber", "sealNumber" }
                        .Select(name => uld.Opened.Element(ns + name))));
                return null;
            case "GetLoadPlans":
                reply.Add(plans.Select(p => Renamed(p, ns + "loadPlans")));
                return null;
            case "GetSortTypes":
                reply.Add(plans.Select(p => Field(p, "sortType")).Distinct().Select(s => new XElement(ns + "sortType", s)));
                return null;
            case "CurrentStatus":
                long highest = (long)request.Element(ns + "highest");
                reply.Add(data.Elements(data.Name.Namespace + "currentStatuses").Where(s => long.Parse(Field(s, "changeId")) > highest)
                    .OrderBy(s => long.Parse(Field(s, "changeId"))).Take(499).Select(s => Renamed(s, ns + "currentStatuses")));
                return null;
            case "LocationCfg":
                reply.Add(data.Elements(data.Name.Namespace + "mapItems").Where(m => (string)m.Attribute("location") == location)
                    .Select(m => Renamed(new XElement(m.Name, m.Elements()), ns + "mapItems")));
                return null;
            case "Update":
                if (updateCab != null)
                    reply.Add(new XElement(ns + "update", Convert.ToBase64String(System.IO.File.ReadAllBytes(updateCab))));
                return null;
            case "Commission":
                reply.Add(new XElement(ns + "error", new XElement(ns + "reason", "Commissioning is a licence check; this stand-in refuses every device")));
                return "licence check refused";
        }
        throw new ArgumentException("Unknown operation " + operation);
    }

    static string Refuse(XElement reply, string why)
    {
        reply.Add(new XElement(reply.Name.Namespace + "msgName", why));
        return why;
    }

    // The data file's element, in the reply's namespace under the reply's element name.
    static XElement Renamed(XElement e, XName name)
    {
        return new XElement(name, e.Elements().Select(c => c.HasElements ? Renamed(c, name.Namespace + c.Name.LocalName) : new XElement(name.Namespace + c.Name.LocalName, c.Value)));
    }
}
