// A plain stand-in for the WS-Trust request types of WIF 3.5
// (Microsoft.IdentityModel.Protocols.WSTrust), not that library: a token request (RST) and its
// serializer, which writes it as WS-Trust February 2005 XML. Only the members the Office 365
// sign-in (part 004) calls. The request and key type constants hold the February 2005 wire values.
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Xml;

namespace Microsoft.IdentityModel.Protocols.WSTrust
{
    public static class RequestTypes
    {
        public const string Issue = "http://schemas.xmlsoap.org/ws/2005/02/trust/Issue";
    }

    public static class KeyTypes
    {
        // A bearer token carries no proof key.
        public const string Bearer = "http://schemas.xmlsoap.org/ws/2005/05/identity/NoProofKey";
    }

    public class RequestSecurityToken
    {
        public string RequestType { get; set; }
        public EndpointAddress AppliesTo { get; set; }
        public string KeyType { get; set; }
        public string TokenType { get; set; }
    }

    public class WSTrustFeb2005RequestSerializer
    {
        public const string TrustNamespace = "http://schemas.xmlsoap.org/ws/2005/02/trust";
        public const string PolicyNamespace = "http://schemas.xmlsoap.org/ws/2004/09/policy";

        /// <summary>Writes the request as a wst:RequestSecurityToken element; unset parts are left out.</summary>
        public void WriteXml(RequestSecurityToken request, XmlWriter writer)
        {
            writer.WriteStartElement("t", "RequestSecurityToken", TrustNamespace);
            WriteElement(writer, "TokenType", request.TokenType);
            WriteElement(writer, "RequestType", request.RequestType);
            if (request.AppliesTo != null)
            {
                writer.WriteStartElement("wsp", "AppliesTo", PolicyNamespace);
                request.AppliesTo.WriteTo(AddressingVersion.WSAddressing10, writer);
                writer.WriteEndElement();
            }
            WriteElement(writer, "KeyType", request.KeyType);
            writer.WriteEndElement();
        }

        private static void WriteElement(XmlWriter writer, string name, string value)
        {
            if (value != null)
            {
                writer.WriteElementString("t", name, TrustNamespace, value);
            }
        }
    }
}
