Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Sync
    
    ''' <summary>
    ''' Client proxy for a SOAP web service that exposes each remote operation in two forms: a
    ''' blocking call, and a Begin/End pair for asynchronous use, all built on
    ''' SoapHttpClientProtocol. A call packs its arguments into an Object array in parameter order.
    ''' Invoke or BeginInvoke then serializes that array into a document/literal wrapped SOAP
    ''' request described by the attribute on the synchronous method. The first element of the
    ''' returned array is cast to the declared return type. The only state is the inherited
    ''' connection settings, such as Url, which every call reads.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://wetter.example/WetterSync/Service1")>  _
    Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '<remarks/>
        Public Sub New()
            ' VB requires the base constructor call to be the first statement, so Url can only be
            ' set after it.
            MyBase.New
            ' Default endpoint for every operation. Callers may assign another Url before calling,
            ' since each request uses the value current at that moment.
            Me.Url = "http://wetter.example/wettersync/wetter.asmx"
        End Sub
        
        '<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wetter.example/WetterSync/Service1/getVersion", RequestNamespace:="http://wetter.example/WetterSync/Service1", ResponseNamespace:="http://wetter.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getVersion() As String
            ' New Object(-1) {} is a zero-length array, so the operation sends no arguments. The
            ' string passed to Invoke must equal this method's name, because the proxy finds the
            ' SOAP attribute and parameter metadata through that name.
            Dim results() As Object = Me.Invoke("getVersion", New Object(-1) {})
            ' results(0) is the return value, already deserialized as the String the signature
            ' declares, so CType only unboxes it.
            Return CType(results(0),String)
        End Function
        
        '<remarks/>
        Public Function BegingetVersion(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the same getVersion request without blocking. The SOAP settings come from the
            ' attributed getVersion, and callback runs when the response arrives, with asyncState
            ' available through the IAsyncResult.
            Return Me.BeginInvoke("getVersion", New Object(-1) {}, callback, asyncState)
        End Function
        
        '<remarks/>
        Public Function EndgetVersion(ByVal asyncResult As System.IAsyncResult) As String
            ' Must receive the IAsyncResult that BegingetVersion returned. It blocks until the
            ' response is in, and rethrows here any fault raised on the asynchronous path.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wetter.example/WetterSync/Service1/getVersionClient", RequestNamespace:="http://wetter.example/WetterSync/Service1", ResponseNamespace:="http://wetter.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getVersionClient() As String
            ' A separate remote operation with the same shape as getVersion: no arguments and one
            ' string result.
            Dim results() As Object = Me.Invoke("getVersionClient", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '<remarks/>
        Public Function BegingetVersionClient(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Only the operation name distinguishes this request from BegingetVersion.
            Return Me.BeginInvoke("getVersionClient", New Object(-1) {}, callback, asyncState)
        End Function
        
        '<remarks/>
        Public Function EndgetVersionClient(ByVal asyncResult As System.IAsyncResult) As String
            ' Pairs only with BegingetVersionClient; passing an IAsyncResult from another Begin
            ' method would read the wrong response.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wetter.example/WetterSync/Service1/getStatusNew", RequestNamespace:="http://wetter.example/WetterSync/Service1", ResponseNamespace:="http://wetter.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getStatusNew(ByVal wert As String) As String
            ' The wrapped style names request elements after the parameters, so this value is sent
            ' as wert. Renaming the parameter changes the XML the server receives.
            Dim results() As Object = Me.Invoke("getStatusNew", New Object() {wert})
            Return CType(results(0),String)
        End Function
        
        '<remarks/>
        Public Function BegingetStatusNew(ByVal wert As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The argument array must list values in the same order as the parameters of
            ' getStatusNew, because the values are matched by position.
            Return Me.BeginInvoke("getStatusNew", New Object() {wert}, callback, asyncState)
        End Function
        
        '<remarks/>
        Public Function EndgetStatusNew(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wetter.example/WetterSync/Service1/getStatus", RequestNamespace:="http://wetter.example/WetterSync/Service1", ResponseNamespace:="http://wetter.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getStatus(ByVal wert As String) As String
            ' Differs from getStatusNew only in the operation name and SOAP action; both take one
            ' string and return one.
            Dim results() As Object = Me.Invoke("getStatus", New Object() {wert})
            Return CType(results(0),String)
        End Function
        
        '<remarks/>
        Public Function BegingetStatus(ByVal wert As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getStatus", New Object() {wert}, callback, asyncState)
        End Function
        
        '<remarks/>
        Public Function EndgetStatus(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Yields the string result of the asynchronous getStatus request.
            Return CType(results(0),String)
        End Function
        
        '<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wetter.example/WetterSync/Service1/getClientIP", RequestNamespace:="http://wetter.example/WetterSync/Service1", ResponseNamespace:="http://wetter.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getClientIP() As String
            ' Takes no arguments, so whatever the result holds is decided entirely on the server
            ' side.
            Dim results() As Object = Me.Invoke("getClientIP", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '<remarks/>
        Public Function BegingetClientIP(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getClientIP", New Object(-1) {}, callback, asyncState)
        End Function
        
        '<remarks/>
        Public Function EndgetClientIP(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wetter.example/WetterSync/Service1/insertLOG", RequestNamespace:="http://wetter.example/WetterSync/Service1", ResponseNamespace:="http://wetter.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub insertLOG(ByVal userName As String, ByVal pdaName As String, ByVal work As String, ByVal version As String)
            ' A Sub, because the operation returns no value and Invoke's result array is
            ' discarded. Values are matched to userName, pdaName, work and version by position, so
            ' reordering the array sends each value under the wrong element name.
            Me.Invoke("insertLOG", New Object() {userName, pdaName, work, version})
        End Sub
        
        '<remarks/>
        Public Function BegininsertLOG(ByVal userName As String, ByVal pdaName As String, ByVal work As String, ByVal version As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("insertLOG", New Object() {userName, pdaName, work, version}, callback, asyncState)
        End Function
        
        '<remarks/>
        Public Sub EndinsertLOG(ByVal asyncResult As System.IAsyncResult)
            ' EndInvoke must still be called, so that a fault from the asynchronous insertLOG
            ' surfaces here rather than going unnoticed.
            Me.EndInvoke(asyncResult)
        End Sub
        
        '<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wetter.example/WetterSync/Service1/getCities", RequestNamespace:="http://wetter.example/WetterSync/Service1", ResponseNamespace:="http://wetter.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getCities(ByVal comID As String) As DataSet
            Dim results() As Object = Me.Invoke("getCities", New Object() {comID})
            ' The response is deserialized into a DataSet, so its schema and rows both travel in
            ' the SOAP body.
            Return CType(results(0),DataSet)
        End Function
        
        '<remarks/>
        Public Function BegingetCities(ByVal comID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getCities", New Object() {comID}, callback, asyncState)
        End Function
        
        '<remarks/>
        Public Function EndgetCities(ByVal asyncResult As System.IAsyncResult) As DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the DataSet built from the asynchronous getCities response; casting it to
            ' any other type would fail.
            Return CType(results(0),DataSet)
        End Function
        
        '<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wetter.example/WetterSync/Service1/getWetterdaten", RequestNamespace:="http://wetter.example/WetterSync/Service1", ResponseNamespace:="http://wetter.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getWetterdaten(ByVal comID As String, ByVal stadtNr As Integer, ByVal datum As String) As DataSet
            ' stadtNr is serialized as an XML integer, while datum is sent as a string whose
            ' format only the server interprets.
            Dim results() As Object = Me.Invoke("getWetterdaten", New Object() {comID, stadtNr, datum})
            Return CType(results(0),DataSet)
        End Function
        
        '<remarks/>
        Public Function BegingetWetterdaten(ByVal comID As String, ByVal stadtNr As Integer, ByVal datum As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getWetterdaten", New Object() {comID, stadtNr, datum}, callback, asyncState)
        End Function
        
        '<remarks/>
        Public Function EndgetWetterdaten(ByVal asyncResult As System.IAsyncResult) As DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Yields the DataSet for the comID, stadtNr and datum passed to BegingetWetterdaten.
            Return CType(results(0),DataSet)
        End Function
        
        '<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wetter.example/WetterSync/Service1/getComID", RequestNamespace:="http://wetter.example/WetterSync/Service1", ResponseNamespace:="http://wetter.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getComID(ByVal comPRID As String, ByVal user As String, ByVal password As String, ByVal deviceID As String) As String
            ' Four strings go in the order comPRID, user, password, deviceID, each as an ordinary
            ' element of the SOAP body.
            Dim results() As Object = Me.Invoke("getComID", New Object() {comPRID, user, password, deviceID})
            Return CType(results(0),String)
        End Function
        
        '<remarks/>
        Public Function BegingetComID(ByVal comPRID As String, ByVal user As String, ByVal password As String, ByVal deviceID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getComID", New Object() {comPRID, user, password, deviceID}, callback, asyncState)
        End Function
        
        '<remarks/>
        Public Function EndgetComID(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wetter.example/WetterSync/Service1/checkComID", RequestNamespace:="http://wetter.example/WetterSync/Service1", ResponseNamespace:="http://wetter.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function checkComID(ByVal comID As String) As Boolean
            Dim results() As Object = Me.Invoke("checkComID", New Object() {comID})
            ' The response element is read as an XML boolean, so results(0) holds a Boolean that
            ' CType unboxes.
            Return CType(results(0),Boolean)
        End Function
        
        '<remarks/>
        Public Function BegincheckComID(ByVal comID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("checkComID", New Object() {comID}, callback, asyncState)
        End Function
        
        '<remarks/>
        Public Function EndcheckComID(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the Boolean answer for the comID sent by BegincheckComID.
            Return CType(results(0),Boolean)
        End Function
        
        '<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wetter.example/WetterSync/Service1/checkUser", RequestNamespace:="http://wetter.example/WetterSync/Service1", ResponseNamespace:="http://wetter.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function checkUser(ByVal comID As String, ByVal user As String, ByVal pw As String, ByVal deviceID As String) As String
            ' Same argument shape as getComID, except that the first value is comID and the third
            ' parameter is named pw, which is also its element name.
            Dim results() As Object = Me.Invoke("checkUser", New Object() {comID, user, pw, deviceID})
            Return CType(results(0),String)
        End Function
        
        '<remarks/>
        Public Function BegincheckUser(ByVal comID As String, ByVal user As String, ByVal pw As String, ByVal deviceID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("checkUser", New Object() {comID, user, pw, deviceID}, callback, asyncState)
        End Function
        
        '<remarks/>
        Public Function EndcheckUser(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wetter.example/WetterSync/Service1/checkUserPasswort", RequestNamespace:="http://wetter.example/WetterSync/Service1", ResponseNamespace:="http://wetter.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function checkUserPasswort(ByVal comID1 As String, ByVal comID2 As String, ByVal user As String, ByVal pw As String) As String
            ' Two separate comID values are sent, comID1 first and then comID2, ahead of user and
            ' pw.
            Dim results() As Object = Me.Invoke("checkUserPasswort", New Object() {comID1, comID2, user, pw})
            Return CType(results(0),String)
        End Function
        
        '<remarks/>
        Public Function BegincheckUserPasswort(ByVal comID1 As String, ByVal comID2 As String, ByVal user As String, ByVal pw As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("checkUserPasswort", New Object() {comID1, comID2, user, pw}, callback, asyncState)
        End Function
        
        '<remarks/>
        Public Function EndcheckUserPasswort(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wetter.example/WetterSync/Service1/checkUserPasswort1236355436543363", RequestNamespace:="http://wetter.example/WetterSync/Service1", ResponseNamespace:="http://wetter.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function checkUserPasswort1236355436543363(ByVal comID2 As String, ByVal user As String, ByVal pw As String) As String
            ' The method name, the SOAP action and the string passed to Invoke must all stay
            ' identical, digits included, or the request no longer matches the server operation.
            Dim results() As Object = Me.Invoke("checkUserPasswort1236355436543363", New Object() {comID2, user, pw})
            Return CType(results(0),String)
        End Function
        
        '<remarks/>
        Public Function BegincheckUserPasswort1236355436543363(ByVal comID2 As String, ByVal user As String, ByVal pw As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Sends comID2, user and pw in that order, without a comID1.
            Return Me.BeginInvoke("checkUserPasswort1236355436543363", New Object() {comID2, user, pw}, callback, asyncState)
        End Function
        
        '<remarks/>
        Public Function EndcheckUserPasswort1236355436543363(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://wetter.example/WetterSync/Service1/getFile", RequestNamespace:="http://wetter.example/WetterSync/Service1", ResponseNamespace:="http://wetter.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getFile(ByVal comID As String, ByVal name As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The return value is declared base64Binary, so the file bytes arrive Base64-encoded
            ' in the XML and are decoded into a Byte() before they are returned. The whole file is
            ' held in memory.
            Dim results() As Object = Me.Invoke("getFile", New Object() {comID, name})
            Return CType(results(0),Byte())
        End Function
        
        '<remarks/>
        Public Function BegingetFile(ByVal comID As String, ByVal name As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getFile", New Object() {comID, name}, callback, asyncState)
        End Function
        
        '<remarks/>
        Public Function EndgetFile(ByVal asyncResult As System.IAsyncResult) As Byte()
            ' Returns the decoded bytes of the file requested through BegingetFile.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Byte())
        End Function
    End Class
    

End Namespace
