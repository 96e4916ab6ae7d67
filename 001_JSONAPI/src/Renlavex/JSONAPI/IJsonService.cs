/*
 * Declares two JSON GET operations: Items takes command text passed as a named parameter, and
 * GetUser takes nothing and returns an account name.
 */
using System.ServiceModel;
using System.ServiceModel.Web;

namespace Renlavex.JSONAPI
{
    [ServiceContract(Name = "IJsonService")]
    public interface IJsonService
    {
        [OperationContract]
        [WebInvoke(Method = "GET", BodyStyle = WebMessageBodyStyle.WrappedRequest, ResponseFormat = WebMessageFormat.Json)]
        string Items(string command);

        [OperationContract]
        [WebInvoke(Method = "GET", ResponseFormat = WebMessageFormat.Json)]
        string GetUser();
    }
}
