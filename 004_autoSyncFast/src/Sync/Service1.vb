Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Sync
    
    ''' <summary>
    ''' Proxy for a SOAP web service, derived from SoapHttpClientProtocol: each call is serialized
    ''' into a SOAP envelope and posted over HTTP to Url. DebuggerStepThrough makes the debugger
    ''' step over these members instead of into them. DesignerCategory("code") makes the IDE open
    ''' the class as code rather than in a designer. The binding name and namespace here must match
    ''' the service description, because every method's SOAP element names are qualified with that
    ''' namespace.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://www.weatherhost.example/WetterSync/Service1")>  _
    Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The constructor does no network work. It only fixes the default endpoint, so creating an
        ''' instance is cheap, and the first round trip happens on the first method call.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Default endpoint for every call made through this instance. Callers can assign a
            ' different Url after construction and before calling, to point the same proxy at
            ' another host; later calls go to the new address.
            Me.Url = "http://www.weatherhost.example/wettersync/wetter.asmx"
        End Sub
        
        ''' <summary>
        ''' Document/Literal with Wrapped parameters: the request body is one element named after
        ''' the operation, in RequestNamespace, with one child element per parameter. The reply is
        ''' unwrapped the same way. The first argument is the SOAPAction header value, which the
        ''' server uses to route the request, so it must match the server exactly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.weatherhost.example/WetterSync/Service1/getVersion", RequestNamespace:="http://www.weatherhost.example/WetterSync/Service1", ResponseNamespace:="http://www.weatherhost.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getVersion() As String
            ' New Object(-1) {} is a zero-element array, since -1 is the upper bound, so the
            ' request element carries no children. The string passed to Invoke must equal this VB
            ' method's name, because the base class finds the SOAP metadata by that name; renaming
            ' the function alone breaks the call.
            Dim results() As Object = Me.Invoke("getVersion", New Object(-1) {})
            ' Invoke returns the deserialized out values, with the return value at index 0. CType
            ' only casts that object to String; no parsing takes place.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts the same request without blocking and returns at once. The callback, if one is
        ''' given, runs when the reply arrives. asyncState is handed back unchanged through
        ''' IAsyncResult.AsyncState so the caller can match replies to requests.
        ''' </summary>
        Public Function BegingetVersion(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getVersion", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Must be called with the IAsyncResult from BegingetVersion, and from no other Begin
        ''' method, because the reply is decoded against the operation that started it. It blocks if
        ''' the reply has not yet arrived.
        ''' </summary>
        Public Function EndgetVersion(ByVal asyncResult As System.IAsyncResult) As String
            ' EndInvoke rethrows any SOAP fault or transport error from the asynchronous call here
            ' rather than in BegingetVersion, so error handling for the async path belongs around
            ' this call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.weatherhost.example/WetterSync/Service1/getVersionClient", RequestNamespace:="http://www.weatherhost.example/WetterSync/Service1", ResponseNamespace:="http://www.weatherhost.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getVersionClient() As String
            ' Same empty-argument pattern as getVersion. Only the operation name and the
            ' SOAPAction differ, so the request element is empty apart from its name.
            Dim results() As Object = Me.Invoke("getVersionClient", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        Public Function BegingetVersionClient(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getVersionClient", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndgetVersionClient(ByVal asyncResult As System.IAsyncResult) As String
            ' The string is still taken from index 0 of the decoded reply, exactly as in the
            ' synchronous getVersionClient.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.weatherhost.example/WetterSync/Service1/getStatusNew", RequestNamespace:="http://www.weatherhost.example/WetterSync/Service1", ResponseNamespace:="http://www.weatherhost.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getStatusNew(ByVal wert As String) As String
            ' The single argument becomes the child element named wert inside the request.
            ' Parameter names are part of the wire format under Literal/Wrapped binding, so
            ' renaming wert changes what the server receives.
            Dim results() As Object = Me.Invoke("getStatusNew", New Object() {wert})
            Return CType(results(0),String)
        End Function
        
        Public Function BegingetStatusNew(ByVal wert As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Argument order in the object array must match the parameter order of the synchronous
            ' getStatusNew, because serialization pairs values with parameters by position.
            Return Me.BeginInvoke("getStatusNew", New Object() {wert}, callback, asyncState)
        End Function
        
        Public Function EndgetStatusNew(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Shape identical to getStatusNew: one string in, one string out. They differ only in
        ''' operation name and SOAPAction, so the server decides which behavior runs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.weatherhost.example/WetterSync/Service1/getStatus", RequestNamespace:="http://www.weatherhost.example/WetterSync/Service1", ResponseNamespace:="http://www.weatherhost.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getStatus(ByVal wert As String) As String
            ' Same one-element argument array as getStatusNew, positioned to match the wert
            ' parameter.
            Dim results() As Object = Me.Invoke("getStatus", New Object() {wert})
            Return CType(results(0),String)
        End Function
        
        Public Function BegingetStatus(ByVal wert As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' As in every Begin method here, the operation name string selects both the SOAPAction
            ' and the reply decoding later done in EndgetStatus.
            Return Me.BeginInvoke("getStatus", New Object() {wert}, callback, asyncState)
        End Function
        
        Public Function EndgetStatus(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.weatherhost.example/WetterSync/Service1/getClientIP", RequestNamespace:="http://www.weatherhost.example/WetterSync/Service1", ResponseNamespace:="http://www.weatherhost.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getClientIP() As String
            ' No arguments are sent. The returned string is whatever the server writes into the
            ' response element, and the client does no processing on it.
            Dim results() As Object = Me.Invoke("getClientIP", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        Public Function BegingetClientIP(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Asynchronous form of getClientIP. The result must be collected with EndgetClientIP.
            Return Me.BeginInvoke("getClientIP", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndgetClientIP(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' A void operation. The server still sends a response envelope, which the proxy reads and
        ''' checks for a fault, but it carries no value to return.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.weatherhost.example/WetterSync/Service1/insertLOG", RequestNamespace:="http://www.weatherhost.example/WetterSync/Service1", ResponseNamespace:="http://www.weatherhost.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub insertLOG(ByVal userName As String, ByVal pdaName As String, ByVal work As String, ByVal version As String)
            ' The result array from Invoke is discarded. A SOAP fault or HTTP error still raises
            ' an exception, so a call that returns normally means the server accepted the request
            ' without a fault. The four values map positionally to userName, pdaName, work and
            ' version.
            Me.Invoke("insertLOG", New Object() {userName, pdaName, work, version})
        End Sub
        
        Public Function BegininsertLOG(ByVal userName As String, ByVal pdaName As String, ByVal work As String, ByVal version As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The four values are packed in the same order as in insertLOG, followed by the
            ' standard callback and state arguments.
            Return Me.BeginInvoke("insertLOG", New Object() {userName, pdaName, work, version}, callback, asyncState)
        End Function
        
        Public Sub EndinsertLOG(ByVal asyncResult As System.IAsyncResult)
            ' Called only to complete the call and surface any exception, because there is no
            ' return value. Skipping it leaves errors from the async call unobserved.
            Me.EndInvoke(asyncResult)
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.weatherhost.example/WetterSync/Service1/getCities", RequestNamespace:="http://www.weatherhost.example/WetterSync/Service1", ResponseNamespace:="http://www.weatherhost.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getCities(ByVal comID As String) As System.Data.DataSet
            ' The DataSet comes back from the XML reply; under the standard DataSet serialization
            ' its schema travels with the data, so the tables and columns are built from the
            ' reply, not defined on the client.
            Dim results() As Object = Me.Invoke("getCities", New Object() {comID})
            ' If the server returns an empty element, CType of Nothing gives Nothing, so callers
            ' should check for that before reading tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Function BegingetCities(ByVal comID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getCities", New Object() {comID}, callback, asyncState)
        End Function
        
        Public Function EndgetCities(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.weatherhost.example/WetterSync/Service1/getWetterdaten", RequestNamespace:="http://www.weatherhost.example/WetterSync/Service1", ResponseNamespace:="http://www.weatherhost.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getWetterdaten(ByVal comID As String, ByVal stadtNr As Integer, ByVal datum As String) As System.Data.DataSet
            ' stadtNr is an Integer and is serialized as an XML integer element, not as text. The
            ' array order comID, stadtNr, datum must stay aligned with the parameter list. For
            ' example, swapping datum and stadtNr in the array would fail serialization, because a
            ' String cannot fill an Integer slot.
            Dim results() As Object = Me.Invoke("getWetterdaten", New Object() {comID, stadtNr, datum})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Function BegingetWetterdaten(ByVal comID As String, ByVal stadtNr As Integer, ByVal datum As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same three values in the same order as getWetterdaten, so both call paths produce
            ' identical request bodies.
            Return Me.BeginInvoke("getWetterdaten", New Object() {comID, stadtNr, datum}, callback, asyncState)
        End Function
        
        Public Function EndgetWetterdaten(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Cast to DataSet exactly as in the synchronous form. The table layout is whatever the
            ' reply's schema describes.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.weatherhost.example/WetterSync/Service1/getSchneeRegionen", RequestNamespace:="http://www.weatherhost.example/WetterSync/Service1", ResponseNamespace:="http://www.weatherhost.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getSchneeRegionen(ByVal comID As String, ByVal land As String) As System.Data.DataSet
            ' Two string arguments, comID then land, placed in the array in parameter order.
            Dim results() As Object = Me.Invoke("getSchneeRegionen", New Object() {comID, land})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Function BegingetSchneeRegionen(ByVal comID As String, ByVal land As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The asynchronous request body matches getSchneeRegionen exactly. Only the completion
            ' path differs.
            Return Me.BeginInvoke("getSchneeRegionen", New Object() {comID, land}, callback, asyncState)
        End Function
        
        Public Function EndgetSchneeRegionen(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.weatherhost.example/WetterSync/Service1/getSchneeDaten", RequestNamespace:="http://www.weatherhost.example/WetterSync/Service1", ResponseNamespace:="http://www.weatherhost.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getSchneeDaten(ByVal comID As String, ByVal ufi As String) As System.Data.DataSet
            ' ufi is sent as a string element alongside comID. The proxy does not validate either
            ' value before sending.
            Dim results() As Object = Me.Invoke("getSchneeDaten", New Object() {comID, ufi})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Function BegingetSchneeDaten(ByVal comID As String, ByVal ufi As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The result is collected with EndgetSchneeDaten, which returns the DataSet.
            Return Me.BeginInvoke("getSchneeDaten", New Object() {comID, ufi}, callback, asyncState)
        End Function
        
        Public Function EndgetSchneeDaten(ByVal asyncResult As System.IAsyncResult) As System.Data.DataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.weatherhost.example/WetterSync/Service1/getComID", RequestNamespace:="http://www.weatherhost.example/WetterSync/Service1", ResponseNamespace:="http://www.weatherhost.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getComID(ByVal comPRID As String, ByVal user As String, ByVal password As String, ByVal deviceID As String) As String
            ' Four strings are sent in the order comPRID, user, password, deviceID and placed as
            ' child elements with those names. The returned string is passed through as the server
            ' sent it.
            Dim results() As Object = Me.Invoke("getComID", New Object() {comPRID, user, password, deviceID})
            Return CType(results(0),String)
        End Function
        
        Public Function BegingetComID(ByVal comPRID As String, ByVal user As String, ByVal password As String, ByVal deviceID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Packs the same four values in the same order as getComID.
            Return Me.BeginInvoke("getComID", New Object() {comPRID, user, password, deviceID}, callback, asyncState)
        End Function
        
        Public Function EndgetComID(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.weatherhost.example/WetterSync/Service1/checkComID", RequestNamespace:="http://www.weatherhost.example/WetterSync/Service1", ResponseNamespace:="http://www.weatherhost.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function checkComID(ByVal comID As String) As Boolean
            Dim results() As Object = Me.Invoke("checkComID", New Object() {comID})
            ' The reply is converted to a Boolean. The XML serializer has already parsed the
            ' response element into a Boolean, so CType here only unboxes it.
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BegincheckComID(ByVal comID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("checkComID", New Object() {comID}, callback, asyncState)
        End Function
        
        Public Function EndcheckComID(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' Any fault from the asynchronous checkComID is raised here, before the Boolean
            ' conversion.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.weatherhost.example/WetterSync/Service1/checkUser", RequestNamespace:="http://www.weatherhost.example/WetterSync/Service1", ResponseNamespace:="http://www.weatherhost.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function checkUser(ByVal comID As String, ByVal user As String, ByVal pw As String, ByVal deviceID As String) As String
            ' Sends comID, user, pw and deviceID in that order. Parameter names such as pw are the
            ' element names the server expects, so they cannot be renamed on their own.
            Dim results() As Object = Me.Invoke("checkUser", New Object() {comID, user, pw, deviceID})
            Return CType(results(0),String)
        End Function
        
        Public Function BegincheckUser(ByVal comID As String, ByVal user As String, ByVal pw As String, ByVal deviceID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Asynchronous form of checkUser with the same four arguments in the same order.
            Return Me.BeginInvoke("checkUser", New Object() {comID, user, pw, deviceID}, callback, asyncState)
        End Function
        
        Public Function EndcheckUser(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.weatherhost.example/WetterSync/Service1/checkUserPasswort", RequestNamespace:="http://www.weatherhost.example/WetterSync/Service1", ResponseNamespace:="http://www.weatherhost.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function checkUserPasswort(ByVal comID1 As String, ByVal comID2 As String, ByVal user As String, ByVal pw As String) As String
            ' comID1 precedes comID2 in the array. Because the wrapped request pairs values with
            ' element names by position, swapping them here would send each value under the
            ' other's name.
            Dim results() As Object = Me.Invoke("checkUserPasswort", New Object() {comID1, comID2, user, pw})
            Return CType(results(0),String)
        End Function
        
        Public Function BegincheckUserPasswort(ByVal comID1 As String, ByVal comID2 As String, ByVal user As String, ByVal pw As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same ordering of comID1, comID2, user, pw as the synchronous checkUserPasswort.
            Return Me.BeginInvoke("checkUserPasswort", New Object() {comID1, comID2, user, pw}, callback, asyncState)
        End Function
        
        Public Function EndcheckUserPasswort(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' The operation name, the SOAPAction suffix, and the string passed to Invoke and
        ''' BeginInvoke must all match this exact name character for character, because the server
        ''' routes on it and the proxy looks up its metadata by it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.weatherhost.example/WetterSync/Service1/checkUserPasswort1236355436543363", RequestNamespace:="http://www.weatherhost.example/WetterSync/Service1", ResponseNamespace:="http://www.weatherhost.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function checkUserPasswort1236355436543363(ByVal comID2 As String, ByVal user As String, ByVal pw As String) As String
            ' Three arguments: comID2, user and pw. Unlike checkUserPasswort, there is no comID1
            ' element in this request.
            Dim results() As Object = Me.Invoke("checkUserPasswort1236355436543363", New Object() {comID2, user, pw})
            Return CType(results(0),String)
        End Function
        
        Public Function BegincheckUserPasswort1236355436543363(ByVal comID2 As String, ByVal user As String, ByVal pw As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Uses the same literal operation name as the synchronous call so the later EndInvoke
            ' decodes the matching reply.
            Return Me.BeginInvoke("checkUserPasswort1236355436543363", New Object() {comID2, user, pw}, callback, asyncState)
        End Function
        
        Public Function EndcheckUserPasswort1236355436543363(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' The return value is marked base64Binary, so the server's bytes travel as base64 text
        ''' inside the XML element. The serializer decodes that text back into a Byte() before
        ''' Invoke returns.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.weatherhost.example/WetterSync/Service1/getFile", RequestNamespace:="http://www.weatherhost.example/WetterSync/Service1", ResponseNamespace:="http://www.weatherhost.example/WetterSync/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getFile(ByVal comID As String, ByVal name As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            Dim results() As Object = Me.Invoke("getFile", New Object() {comID, name})
            ' After decoding, results(0) already holds a Byte(), and CType only casts it. An empty
            ' or missing element yields an empty array or Nothing, so callers should check before
            ' writing the bytes out.
            Return CType(results(0),Byte())
        End Function
        
        Public Function BegingetFile(ByVal comID As String, ByVal name As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Sends comID and name in the same order as getFile. The base64 decoding happens when
            ' EndgetFile completes the call.
            Return Me.BeginInvoke("getFile", New Object() {comID, name}, callback, asyncState)
        End Function
        
        Public Function EndgetFile(ByVal asyncResult As System.IAsyncResult) As Byte()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Returns the decoded Byte() from the asynchronous reply. For example, three bytes
            ' sent as the base64 text "AQID" arrive here as the array {1, 2, 3}.
            Return CType(results(0),Byte())
        End Function
    End Class
    
End Namespace
