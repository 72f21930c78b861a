' SOAP client proxy for a web service that offers SendTelegramMessage. The constructor sets the
' endpoint. The blocking call and the Begin/End pair send the same three strings (token, chat ID,
' text) in the tempuri.org namespace. Each returns the first element of the reply as a string.
' EndSendTelegramMessage must be given the IAsyncResult that BeginSendTelegramMessage returned.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Telegram
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Callers can reassign Url after construction to reach another host.
            Me.Url = "http://alert-gateway.example:5000/Service1.asmx"
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendTelegramMessage", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendTelegramMessage(ByVal iToken As String, ByVal iChatID As String, ByVal iString As String) As String
            ' Invoke blocks until the reply arrives and throws on SOAP faults or transport errors.
            ' The order of the array must match the service's parameter order.
            Dim results() As Object = Me.Invoke("SendTelegramMessage", New Object() {iToken, iChatID, iString})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginSendTelegramMessage(ByVal iToken As String, ByVal iChatID As String, ByVal iString As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Returns at once, and the callback, if one is given, runs when the reply is ready.
            Return Me.BeginInvoke("SendTelegramMessage", New Object() {iToken, iChatID, iString}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndSendTelegramMessage(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
    End Class
    
End Namespace
