// A stand-in for the programs this product is hosted in, IIS with a claims-based SharePoint site,
// which do not run here; it is not those programs and does only their part. Its build lays out the
// site around its own bin folder: web.config and Default.aspx from here, the part-001 service
// (ISAPI) under /_vti_bin, the part-002 user controls (CONTROLTEMPLATES) under /_controltemplates
// and the scripts they load under /_layouts. It runs that site in ASP.NET in process, fed by an
// HttpListener on 127.0.0.1, and gives each service call the claims principal that SharePoint's
// sign-in would: one UPN claim, from web.config's "Upn" setting. Mono's UriTemplate unescapes a
// query before it splits it at '&' and '=', which cuts a command such as "Where":"ID = 1"; each
// call takes its parameters from the query as IIS's WCF reads it.
// Start: mono stubs/SharePointHost/bin/Debug/site/bin/SharePointHost.exe PORT
using System;
using System.Collections.ObjectModel;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Principal;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Configuration;
using System.ServiceModel.Description;
using System.ServiceModel.Dispatcher;
using System.Threading;
using System.Web;
using System.Web.Hosting;
using System.Web.UI.WebControls;
using Microsoft.IdentityModel.Claims;
using Renlavex.JSONAPI.Extras.Examples.Webparts.SharePointJsonBlogReader;

namespace SharePointHost
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            var site = Path.GetDirectoryName(AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/', '\\'));
            var host = (Host)ApplicationHost.CreateApplicationHost(typeof(Host), "/", site);
            host.Run(int.Parse(args[0]));
        }
    }

    /// <summary>Lives in the site's application domain and hands it each request.</summary>
    public class Host : MarshalByRefObject
    {
        public override object InitializeLifetimeService()
        {
            return null;
        }

        public void Run(int port)
        {
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("Listening on http://127.0.0.1:" + port + "/");
            while (true)
            {
                var context = listener.GetContext();
                ThreadPool.QueueUserWorkItem(_ => HttpRuntime.ProcessRequest(new Request(context)));
            }
        }
    }

    class Request : SimpleWorkerRequest
    {
        readonly HttpListenerContext context;

        public Request(HttpListenerContext context)
            : base(context.Request.Url.AbsolutePath.TrimStart('/'), context.Request.Url.Query.TrimStart('?'), TextWriter.Null)
        {
            this.context = context;
        }

        string Path { get { return context.Request.Url.AbsolutePath; } }

        // The file path ends at the first '/' after a '.', so /x/JsonService.svc/Items has path info /Items.
        int Cut { get { var dot = Path.IndexOf('.'); return dot < 0 ? -1 : Path.IndexOf('/', dot); } }

        public override string GetUriPath() { return Path; }
        public override string GetFilePath() { return Cut < 0 ? Path : Path.Substring(0, Cut); }
        public override string GetPathInfo() { return Cut < 0 ? string.Empty : Path.Substring(Cut); }
        public override string GetHttpVerbName() { return context.Request.HttpMethod; }
        public override string GetKnownRequestHeader(int index) { return context.Request.Headers[GetKnownRequestHeaderName(index)]; }
        public override string GetUnknownRequestHeader(string name) { return context.Request.Headers[name]; }
        public override void SendStatus(int statusCode, string statusDescription) { context.Response.StatusCode = statusCode; }
        public override void SendKnownResponseHeader(int index, string value) { SendUnknownResponseHeader(GetKnownResponseHeaderName(index), value); }

        public override void SendUnknownResponseHeader(string name, string value)
        {
            if (name != "Content-Length" && name != "Transfer-Encoding")
                context.Response.AddHeader(name, value);
        }

        public override void SendResponseFromMemory(byte[] data, int length) { context.Response.OutputStream.Write(data, 0, length); }

        public override void SendResponseFromFile(string filename, long offset, long length)
        {
            var data = File.ReadAllBytes(filename);
            SendResponseFromMemory(data, data.Length);
        }

        public override void EndOfRequest() { context.Response.Close(); }
    }

    /// <summary>
    /// web.config's default service behaviour: every operation runs under a principal whose
    /// identity holds the configured UPN claim, as SharePoint's claims sign-in gives it, with the
    /// parameters that the query string holds.
    /// </summary>
    public class ClaimsBehavior : BehaviorExtensionElement, IServiceBehavior
    {
        public override Type BehaviorType { get { return typeof(ClaimsBehavior); } }
        protected override object CreateBehavior() { return this; }
        public void AddBindingParameters(ServiceDescription description, ServiceHostBase host, Collection<ServiceEndpoint> endpoints, BindingParameterCollection parameters) { }
        public void Validate(ServiceDescription description, ServiceHostBase host) { }

        public void ApplyDispatchBehavior(ServiceDescription description, ServiceHostBase host)
        {
            foreach (var contract in description.Endpoints.Select(e => e.Contract))
                foreach (ChannelDispatcher dispatcher in host.ChannelDispatchers)
                    foreach (var endpoint in dispatcher.Endpoints.Where(e => e.ContractName == contract.Name))
                        foreach (var operation in endpoint.DispatchRuntime.Operations)
                        {
                            var names = contract.Operations.Find(operation.Name).Messages[0].Body.Parts.Select(part => part.Name);
                            operation.Invoker = new Invoker(operation.Invoker, names.ToArray());
                        }
        }

        class Invoker : IOperationInvoker
        {
            readonly IOperationInvoker inner;
            readonly string[] names;

            public Invoker(IOperationInvoker inner, string[] names)
            {
                this.inner = inner;
                this.names = names;
            }

            public bool IsSynchronous { get { return inner.IsSynchronous; } }
            public object[] AllocateInputs() { return inner.AllocateInputs(); }

            public object Invoke(object instance, object[] inputs, out object[] outputs)
            {
                var upn = new Claim("http://schemas.xmlsoap.org/ws/2005/05/identity/claims/upn", ConfigurationManager.AppSettings["Upn"]);
                Thread.CurrentPrincipal = new GenericPrincipal(new ClaimsIdentity(new[] { upn }, "Claims"), null);
                var request = (HttpRequestMessageProperty)OperationContext.Current.IncomingMessageProperties[HttpRequestMessageProperty.Name];
                var query = HttpUtility.ParseQueryString(request.QueryString);
                for (var i = 0; i < names.Length; i++)
                    inputs[i] = query[names[i]] ?? inputs[i];
                return inner.Invoke(instance, inputs, out outputs);
            }

            public IAsyncResult InvokeBegin(object instance, object[] inputs, AsyncCallback callback, object state) { return inner.InvokeBegin(instance, inputs, callback, state); }
            public object InvokeEnd(object instance, out object[] outputs, IAsyncResult result) { return inner.InvokeEnd(instance, out outputs, result); }
        }
    }

    /// <summary>
    /// The blog reader web part as a page places it. Mono's WebPart.Direction throws
    /// NotImplementedException when the part renders its tag; this gives the unset direction instead.
    /// </summary>
    public class BlogReader : SharePointJsonBlogReader
    {
        public override ContentDirection Direction { get { return ContentDirection.NotSet; } set { } }
    }
}
