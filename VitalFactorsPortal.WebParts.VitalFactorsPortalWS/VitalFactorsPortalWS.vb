' Wraps a remote SOAP web service as a client class, giving each remote operation a blocking
' method plus a Begin/End pair for asynchronous calls. Every method packs its arguments into an
' object array in parameter order and passes it, with the operation name, to the base protocol's
' Invoke or BeginInvoke. It then casts the first element of the returned array to the declared
' type. All calls on an instance go to the address held in Url when each call is made.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' The binding name and namespace must match the service description. DebuggerStepThrough makes the
''' debugger step over these members instead of into them.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="VitalFactorsPortalWSSoap", [Namespace]:="http://tempuri.org/VFP/VitalFactorsPortal")>  _
Public Class VitalFactorsPortalWS
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    Public Sub New()
        MyBase.New
        ' This is only the default endpoint. Callers may assign Url after construction to target
        ' another server, and each later call uses whatever Url holds at that moment.
        Me.Url = "http://localhost:8080/VFP/VitalFactorsPortalWS.asmx"
    End Sub
    
    ''' <summary>
    ''' The SOAP action and namespaces must match the server's exactly, or the request will not be
    ''' dispatched. Literal/Wrapped places the parameters inside an element named after the
    ''' operation.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VFP/VitalFactorsPortal/GetDivisionsForUser", RequestNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", ResponseNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetDivisionsForUser(ByVal UserID As String) As System.Data.DataSet
        ' The operation name string must equal the remote method name. A SOAP fault surfaces as an
        ' exception thrown from Invoke, not as a Nothing result.
        Dim results() As Object = Me.Invoke("GetDivisionsForUser", New Object() {UserID})
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    ''' <summary>
    ''' Starts the call without blocking. The returned IAsyncResult must later be passed to
    ''' EndGetDivisionsForUser to obtain the DataSet.
    ''' </summary>
    Public Function BeginGetDivisionsForUser(ByVal UserID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetDivisionsForUser", New Object() {UserID}, callback, asyncState)
    End Function
    
    Public Function EndGetDivisionsForUser(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
        ' EndInvoke waits if the call is still running and rethrows any fault from the server.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VFP/VitalFactorsPortal/IsUserAlowedIn", RequestNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", ResponseNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function IsUserAlowedIn(ByVal UserID As String) As Boolean
        ' "IsUserAlowedIn" must stay spelled as the server spells it, matching the action URI
        ' above. Renaming only the string would break dispatch.
        Dim results() As Object = Me.Invoke("IsUserAlowedIn", New Object() {UserID})
        Return CType(results(0),Boolean)
    End Function
    
    Public Function BeginIsUserAlowedIn(ByVal UserID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("IsUserAlowedIn", New Object() {UserID}, callback, asyncState)
    End Function
    
    Public Function EndIsUserAlowedIn(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' CType converts the deserialized element to Boolean, so a missing result raises an error
        ' instead of yielding a value.
        Return CType(results(0),Boolean)
    End Function
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VFP/VitalFactorsPortal/GetVitalFactorsForUser", RequestNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", ResponseNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetVitalFactorsForUser(ByVal Month As String, ByVal Year As String) As System.Data.DataSet
        ' Month precedes Year in the array because the array order must follow the parameter order
        ' in the request message.
        Dim results() As Object = Me.Invoke("GetVitalFactorsForUser", New Object() {Month, Year})
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    Public Function BeginGetVitalFactorsForUser(ByVal Month As String, ByVal Year As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Uses the same argument order as the blocking call.
        Return Me.BeginInvoke("GetVitalFactorsForUser", New Object() {Month, Year}, callback, asyncState)
    End Function
    
    Public Function EndGetVitalFactorsForUser(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VFP/VitalFactorsPortal/GetVitalFactorsOrderByTotalRev", RequestNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", ResponseNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetVitalFactorsOrderByTotalRev(ByVal Month As String, ByVal Year As String) As System.Data.DataSet
        ' Shares the argument shape of GetVitalFactorsForUser and differs only in the operation
        ' invoked.
        Dim results() As Object = Me.Invoke("GetVitalFactorsOrderByTotalRev", New Object() {Month, Year})
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    Public Function BeginGetVitalFactorsOrderByTotalRev(ByVal Month As String, ByVal Year As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetVitalFactorsOrderByTotalRev", New Object() {Month, Year}, callback, asyncState)
    End Function
    
    Public Function EndGetVitalFactorsOrderByTotalRev(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VFP/VitalFactorsPortal/GetMonthAndYearForUser", RequestNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", ResponseNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetMonthAndYearForUser() As System.Data.DataSet
        ' New Object(-1) {} is an empty array, so the request carries zero parameters rather than
        ' a Nothing argument list.
        Dim results() As Object = Me.Invoke("GetMonthAndYearForUser", New Object(-1) {})
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    Public Function BeginGetMonthAndYearForUser(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetMonthAndYearForUser", New Object(-1) {}, callback, asyncState)
    End Function
    
    Public Function EndGetMonthAndYearForUser(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
        ' Must receive the IAsyncResult from BeginGetMonthAndYearForUser. A result from another
        ' operation's Begin call would not yield this DataSet.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),System.Data.DataSet)
    End Function
End Class
