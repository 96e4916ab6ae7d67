/*
 * Forwards the asynchronous WS-Trust Feb 2005 Issue call to the channel that ClientBase builds
 * from the given binding and address. BeginIssue starts the request, and EndIssue, given that
 * IAsyncResult, returns the reply message.
 */
using System;
using System.ServiceModel;
using System.ServiceModel.Channels;

/// <summary>
/// The WCF client of the WS-Trust Feb 2005 Issue operation.
/// </summary>
internal class WSTrustIssueClient : ClientBase<IWSTrustFeb2005Contract>, IWSTrustFeb2005Contract
{
    public WSTrustIssueClient(Binding binding, EndpointAddress remoteAddress)
        : base(binding, remoteAddress)
    {
    }

    public IAsyncResult BeginIssue(Message request, AsyncCallback callback, object state)
    {
        return Channel.BeginIssue(request, callback, state);
    }

    public Message EndIssue(IAsyncResult result)
    {
        return Channel.EndIssue(result);
    }
}
