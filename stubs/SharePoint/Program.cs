// A plain stand-in for SharePoint's Webs web service (_vti_bin/Webs.asmx), not SharePoint: it lets
// the connector's SHOW DATABASES / SHOW ALL DATABASES run on this machine without a SharePoint farm.
//
//   mono SharePointStandIn.exe <port> <datafile>
//
// It listens on http://127.0.0.1:<port>/ and answers SOAP 1.1 POSTs to <site path>/_vti_bin/Webs.asmx
// for two operations, chosen by SOAPAction:
//   GetWebCollection        the direct sub-webs of the site
//   GetAllSubWebCollection  every web below the site, at any depth
// Both reply <OpResponse><OpResult><Webs><Web Title=".." Url=".."/>...</Webs></OpResult></OpResponse>
// in SharePoint's Webs namespace, with no whitespace between elements. Every other request gets an
// HTTP 500 SOAP fault without <detail>.
//
// Data file: one web a line, "Title<TAB>server-relative path" (e.g. "Team<TAB>/sites/dev/team");
// blank lines and lines starting with # are skipped. A web is below the site when its path starts
// with the site path (the request path before /_vti_bin/) and a "/", and is a direct sub-web when
// the rest of its path is a single segment. Url is served as the request's scheme://host:port plus
// the web's path.
// Each request is logged on standard output with its Cookie header (a sign-in cookie, if any).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Security;
using System.Text;

static class Program
{
    const string Ns = "http://schemas.microsoft.com/sharepoint/soap/";
    const string Service = "/_vti_bin/webs.asmx";

    static int Main(string[] args)
    {
        if (args.Length != 2 || !int.TryParse(args[0], out int port))
        {
            Console.Error.WriteLine("usage: mono SharePointStandIn.exe <port> <datafile>");
            return 2;
        }
        var webs = File.ReadAllLines(args[1])
            .Where(l => l.Trim().Length > 0 && !l.StartsWith("#"))
            .Select(l => l.Split('\t'))
            .Select(p => new { Title = p[0], Path = "/" + p[1].Trim().Trim('/') })
            .ToList();

        var listener = new HttpListener();
        listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
        listener.Start();
        Console.WriteLine("SharePoint stand-in (Webs.asmx) on http://127.0.0.1:" + port + "/, " + webs.Count + " webs from " + args[1]);

        while (true)
        {
            HttpListenerContext context = listener.GetContext();
            HttpListenerRequest request = context.Request;
            string path = request.Url.AbsolutePath;
            string action = (request.Headers["SOAPAction"] ?? "").Trim('"');
            string op = action.StartsWith(Ns) ? action.Substring(Ns.Length) : "";
            string reply;
            int status = 200;
            if (request.HttpMethod == "POST" && path.EndsWith(Service, StringComparison.OrdinalIgnoreCase)
                && (op == "GetWebCollection" || op == "GetAllSubWebCollection"))
            {
                string site = path.Substring(0, path.Length - Service.Length).TrimEnd('/') + "/";
                string host = request.Url.GetLeftPart(UriPartial.Authority);
                var body = new StringBuilder("<Webs>");
                foreach (var web in webs)
                {
                    if (!web.Path.StartsWith(site, StringComparison.OrdinalIgnoreCase)) continue;
                    if (op == "GetWebCollection" && web.Path.IndexOf('/', site.Length) >= 0) continue;
                    body.Append("<Web Title=\"" + SecurityElement.Escape(web.Title) + "\" Url=\"" + SecurityElement.Escape(host + web.Path) + "\"/>");
                }
                body.Append("</Webs>");
                reply = "<" + op + "Response xmlns=\"" + Ns + "\"><" + op + "Result>" + body + "</" + op + "Result></" + op + "Response>";
            }
            else
            {
                status = 500;
                reply = "<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" +
                    SecurityElement.Escape("The SharePoint stand-in does not serve " + request.HttpMethod + " " + path + " " + action) +
                    "</faultstring></soap:Fault>";
            }
            Console.WriteLine(status + " " + request.HttpMethod + " " + path + " " + op + " Cookie: " + request.Headers["Cookie"]);
            byte[] bytes = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>" + reply + "</soap:Body></soap:Envelope>");
            context.Response.StatusCode = status;
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
            context.Response.Close();
        }
    }
}
