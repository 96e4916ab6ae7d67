using System.ServiceModel.Channels;
using System.Xml;
using Microsoft.IdentityModel.Protocols.WSTrust;

namespace Renlavex.SharePointConnector.Office365Provider
{
    /// <summary>
    /// The body of a WS-Trust Issue message: the token request, written through the serializer.
    /// </summary>
    internal sealed class RequestSecurityTokenBodyWriter : BodyWriter
    {
        private readonly WSTrustFeb2005RequestSerializer _serializer;
        private readonly RequestSecurityToken _rst;

        public RequestSecurityTokenBodyWriter(WSTrustFeb2005RequestSerializer serializer, RequestSecurityToken rst)
            : base(true)
        {
            _serializer = serializer;
            _rst = rst;
        }

        protected override void OnWriteBodyContents(XmlDictionaryWriter writer)
        {
            _serializer.WriteXml(_rst, writer);
        }
    }
}
