' Typed SOAP client for the portal web service, built on SoapHttpClientProtocol. Each remote
' operation appears three ways: a blocking call through Invoke, plus a Begin/End pair over
' BeginInvoke and EndInvoke for asynchronous use. Every method packs its arguments into an object
' array in declared order. It unpacks the reply by casting the first element of the returned array
' to the operation's result type. Calls go to the address in Url, which starts at a fixed local
' default; the web parts replace it with their configured address before calling IsUserAlowedIn.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace VitalFactorsPortalWS
    
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these members, and DesignerCategory "code"
    ''' opens the file in the code editor instead of a designer. The binding attribute names the
    ''' SOAP binding and namespace for these calls.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="VitalFactorsPortalWSSoap", [Namespace]:="http://tempuri.org/VFP/VitalFactorsPortal")>  _
    Public Class VitalFactorsPortalWS
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Only a default; callers assign Url before calling when the service lives elsewhere.
            Me.Url = "http://localhost:8080/VFP/VitalFactorsPortalWS.asmx"
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VFP/VitalFactorsPortal/GetDivisionsForUser", RequestNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", ResponseNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDivisionsForUser(ByVal UserID As String) As System.Data.DataSet
            ' Document/literal, wrapped style: the request body is one element named after the
            ' operation, holding a UserID child, and the SOAP action comes from the attribute
            ' above. Invoke blocks until the reply arrives and throws on SOAP faults.
            Dim results() As Object = Me.Invoke("GetDivisionsForUser", New Object() {UserID})
            ' Index 0 of the reply array is the return value; ByRef or out results would follow
            ' it, and this operation has none.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginGetDivisionsForUser(ByVal UserID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the same call without blocking; callback runs on completion, and asyncState
            ' comes back through the IAsyncResult.
            Return Me.BeginInvoke("GetDivisionsForUser", New Object() {UserID}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetDivisionsForUser(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            ' Needs the IAsyncResult from the matching Begin call; it waits if the call is still
            ' running and rethrows any fault from it.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VFP/VitalFactorsPortal/IsUserAlowedIn", RequestNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", ResponseNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IsUserAlowedIn(ByVal UserID As String) As Boolean
            Dim results() As Object = Me.Invoke("IsUserAlowedIn", New Object() {UserID})
            ' A Boolean reply; the web parts treat True as permission to load their user control.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Function BeginIsUserAlowedIn(ByVal UserID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("IsUserAlowedIn", New Object() {UserID}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndIsUserAlowedIn(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' Unpacks the reply the same way as the synchronous form, once the asynchronous call
            ' completes.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VFP/VitalFactorsPortal/GetVitalFactorsForUser", RequestNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", ResponseNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVitalFactorsForUser(ByVal Month As String, ByVal Year As String) As System.Data.DataSet
            ' Month and Year travel as strings in that order, and the array order must match the
            ' parameter order the service expects.
            Dim results() As Object = Me.Invoke("GetVitalFactorsForUser", New Object() {Month, Year})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginGetVitalFactorsForUser(ByVal Month As String, ByVal Year As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetVitalFactorsForUser", New Object() {Month, Year}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetVitalFactorsForUser(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VFP/VitalFactorsPortal/GetVitalFactorsOrderByTotalRev", RequestNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", ResponseNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVitalFactorsOrderByTotalRev(ByVal Month As String, ByVal Year As String) As System.Data.DataSet
            ' Same shape as GetVitalFactorsForUser; only the operation name and action differ.
            Dim results() As Object = Me.Invoke("GetVitalFactorsOrderByTotalRev", New Object() {Month, Year})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginGetVitalFactorsOrderByTotalRev(ByVal Month As String, ByVal Year As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetVitalFactorsOrderByTotalRev", New Object() {Month, Year}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetVitalFactorsOrderByTotalRev(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VFP/VitalFactorsPortal/GetMonthAndYearForUser", RequestNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", ResponseNamespace:="http://tempuri.org/VFP/VitalFactorsPortal", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMonthAndYearForUser() As System.Data.DataSet
            ' New Object(-1) {} is a zero-length array because its upper bound is -1, so the
            ' request carries no parameters.
            Dim results() As Object = Me.Invoke("GetMonthAndYearForUser", New Object(-1) {})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Function BeginGetMonthAndYearForUser(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The asynchronous form passes the same empty argument array.
            Return Me.BeginInvoke("GetMonthAndYearForUser", New Object(-1) {}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndGetMonthAndYearForUser(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
    End Class
End Namespace
