/*
 * Declares a WCF service contract for the WS-Trust February 2005 Issue operation as an
 * asynchronous Begin/End pair that sends and receives raw SOAP messages, encrypted and signed.
 */
using System.ServiceModel;
using System;
using System.Net.Security;
using System.ServiceModel.Channels;

[ServiceContract(Name = "IWSTrustFeb2005Contract")]
internal interface IWSTrustFeb2005Contract
{
    [OperationContract(ProtectionLevel = ProtectionLevel.EncryptAndSign, Action = @"http://schemas.xmlsoap.org/ws/2005/02/trust/RST/Issue", ReplyAction = @"http://schemas.xmlsoap.org/ws/2005/02/trust/RSTR/Issue", AsyncPattern = true)]
    IAsyncResult BeginIssue(Message request, AsyncCallback callback, object state);
    Message EndIssue(IAsyncResult result);
}
