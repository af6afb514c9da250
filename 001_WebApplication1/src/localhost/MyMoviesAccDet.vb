' Calls a SOAP web service over HTTP, exposing two remote operations that each take one string and
' return a DataSet. Each operation has a blocking form and a Begin/End pair. The pair must be used
' in order, passing Begin's IAsyncResult to End, which unpacks the result the same way the
' blocking form does. All calls go through the inherited Invoke, BeginInvoke and EndInvoke, which
' return the response parts as an object array whose first element holds the DataSet.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace localhost
    
    <System.Web.Services.WebServiceBindingAttribute(Name:="MyMoviesAccDetSoap", [Namespace]:="http://tempuri.org/"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class MyMoviesAccDet
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' This is only the default endpoint; callers can assign Url again before a call to
            ' reach another server.
            Me.Url = "http://localhost/webapplication1/MyMoviesAccDet.asmx"
        End Sub
        
        ''' <summary>
        ''' The action and namespaces here must match the service's binding, because the wrapped
        ''' literal style puts the argument inside an element named after the operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetMyAccount", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMyAccount(ByVal CustomerID As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("GetMyAccount", New Object() {CustomerID})
            ' CType throws if the first response part is not a DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Function BeginGetMyAccount(ByVal CustomerID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The callback and asyncState pass through unchanged, and asyncState comes back on the
            ' returned IAsyncResult.
            Return Me.BeginInvoke("GetMyAccount", New Object() {CustomerID}, callback, asyncState)
        End Function
        
        Public Function EndGetMyAccount(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' EndInvoke waits for the call to finish if it is still running, and rethrows any
            ' fault the call raised.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetMyAccountDetails", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMyAccountDetails(ByVal OrderID As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("GetMyAccountDetails", New Object() {OrderID})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Function BeginGetMyAccountDetails(ByVal OrderID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetMyAccountDetails", New Object() {OrderID}, callback, asyncState)
        End Function
        
        Public Function EndGetMyAccountDetails(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
    End Class
End Namespace
