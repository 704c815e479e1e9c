' Wraps a remote SOAP web service in a client object, so the rest of the program can call its
' operations as ordinary methods. Each operation has three entry points: a blocking call that goes
' through Invoke, and a Begin/End pair that goes through BeginInvoke and EndInvoke. The End method
' returns the same typed value as the blocking call. The constructor picks the endpoint address
' once from application configuration, and callers may reassign Url before making calls. Each
' reply arrives as an object array whose first element is cast to the declared return type, which
' may be bytes, a scalar, a string or the two-field ActivationResponse class.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace NetsimAccess
    
    ''' <summary>
    ''' The binding attribute ties the SOAP operations below to one binding name and namespace, and
    ''' each method attribute repeats that namespace for its request and response elements, so
    ''' changing one without the others would put messages in a namespace the binding does not
    ''' declare. Inheriting SoapHttpClientProtocol supplies Invoke, BeginInvoke, EndInvoke, Url and
    ''' the HTTP transport.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="NetsimAccessSoap", [Namespace]:="http://tempuri.org/Selnero.TE.Services/NetsimAccess")>  _
    Public Class NetsimAccess
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Settles the endpoint address at construction, so every call on this instance goes to the
        ''' same place until Url is reassigned.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Looks up the address under a fixed appSettings key in the application's
            ' configuration file. When the key is absent the result is Nothing, which selects the
            ' fallback branch.
            Dim urlSetting As String = System.Configuration.ConfigurationSettings.AppSettings("CytaFen.NetsimAccess.NetsimAccess")
            If (Not (urlSetting) Is Nothing) Then
                ' Concatenating with an empty string leaves the text unchanged, so the configured
                ' value is used exactly as written. A setting that is present but empty still
                ' takes this branch rather than the fallback.
                Me.Url = String.Concat(urlSetting, "")
            Else
                ' Used only when no configured address exists, so pointing at another server means
                ' adding the setting rather than changing any call.
                Me.Url = "http://licensing.example/test/NetsimAccess.asmx"
            End If
        End Sub
        
        ''' <summary>
        ''' The first string is sent as the SOAPAction header. With document/literal and Bare
        ''' parameter style, each argument is written as its own element directly in the SOAP body
        ''' rather than wrapped in an element named after the operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Selnero.TE.Services/NetsimAccess/retrieveLicenseServerComman"& _ 
            "dSet", RequestNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", ResponseNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function retrieveLicenseServerCommandSet() As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' New Object(-1) {} has upper bound -1, that is zero elements, so the request carries
            ' no arguments. Invoke reads the metadata of the method in this class whose name or
            ' MessageName equals the string, so renaming the method without changing the string
            ' breaks the call.
            Dim results() As Object = Me.Invoke("retrieveLicenseServerCommandSet", New Object(-1) {})
            ' Invoke returns the reply's values in order with the return value at index 0. The
            ' base64Binary mapping means the reply's base64 text arrives already decoded to bytes,
            ' and a Nothing value stays Nothing rather than becoming an empty array.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Starts the same request without blocking. The callback, if given, runs when the reply
        ''' arrives, and asyncState is carried on the returned IAsyncResult for the caller's use.
        ''' </summary>
        Public Function BeginretrieveLicenseServerCommandSet(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("retrieveLicenseServerCommandSet", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Must receive the IAsyncResult from the matching Begin call. It waits for completion if
        ''' needed and raises any transport or SOAP fault that occurred, so errors from an
        ''' asynchronous call surface here rather than in Begin.
        ''' </summary>
        Public Function EndretrieveLicenseServerCommandSet(ByVal asyncResult As System.IAsyncResult) As Byte()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Overloads the parameterless method of the same name. MessageName below gives it a
        ''' distinct name for Invoke, while RequestElementName and ResponseElementName fix the
        ''' element names used on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Selnero.TE.Services/NetsimAccess/retrieveLicenseServerComman"& _ 
            "dSet2", RequestElementName:="retrieveLicenseServerCommandSet2", RequestNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", ResponseElementName:="retrieveLicenseServerCommandSet2Response", ResponseNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        <System.Web.Services.WebMethodAttribute(MessageName:="retrieveLicenseServerCommandSet1")>  _
        Public Function retrieveLicenseServerCommandSet(ByVal sku As String) As <System.Xml.Serialization.XmlElementAttribute("retrieveLicenseServerCommandSet2Result", DataType:="base64Binary")> Byte()
            ' Passes the MessageName rather than the method name, because the plain name already
            ' identifies the parameterless overload. The one-element array makes sku the only body
            ' element.
            Dim results() As Object = Me.Invoke("retrieveLicenseServerCommandSet1", New Object() {sku})
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' The 1 suffix on the Begin and End names follows the MessageName, so these do not clash
        ''' with the asynchronous pair of the parameterless overload.
        ''' </summary>
        Public Function BeginretrieveLicenseServerCommandSet1(ByVal sku As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("retrieveLicenseServerCommandSet1", New Object() {sku}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the decoded bytes read from the retrieveLicenseServerCommandSet2Result element.
        ''' </summary>
        Public Function EndretrieveLicenseServerCommandSet1(ByVal asyncResult As System.IAsyncResult) As Byte()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Same shape as the license-server operation with a sku argument, but the name is not
        ''' overloaded, so no MessageName or element renaming is needed.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Selnero.TE.Services/NetsimAccess/retrieveDemoCommandSet", RequestNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", ResponseNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function retrieveDemoCommandSet(ByVal sku As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The array order must match this method's parameter order, since Invoke pairs values
            ' with parameters by position.
            Dim results() As Object = Me.Invoke("retrieveDemoCommandSet", New Object() {sku})
            Return CType(results(0),Byte())
        End Function
        
        Public Function BeginretrieveDemoCommandSet(ByVal sku As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("retrieveDemoCommandSet", New Object() {sku}, callback, asyncState)
        End Function
        
        Public Function EndretrieveDemoCommandSet(ByVal asyncResult As System.IAsyncResult) As Byte()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Sends four body elements. uniqueKey is written as base64 text because of its parameter
        ''' attribute, while the three strings go as plain text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Selnero.TE.Services/NetsimAccess/retrieveCommandSet", RequestNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", ResponseNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function retrieveCommandSet(ByVal userName As String, ByVal password As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal uniqueKey() As Byte, ByVal sku As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The order userName, password, uniqueKey, sku must follow the parameter list.
            ' Swapping two string entries would still compile but would send each value under the
            ' other's element name.
            Dim results() As Object = Me.Invoke("retrieveCommandSet", New Object() {userName, password, uniqueKey, sku})
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Takes the same four values ahead of callback and asyncState and builds an identical
        ''' request.
        ''' </summary>
        Public Function BeginretrieveCommandSet(ByVal userName As String, ByVal password As String, ByVal uniqueKey() As Byte, ByVal sku As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("retrieveCommandSet", New Object() {userName, password, uniqueKey, sku}, callback, asyncState)
        End Function
        
        Public Function EndretrieveCommandSet(ByVal asyncResult As System.IAsyncResult) As Byte()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Parameter order differs from retrieveCommandSet: sku comes before uniqueKey. The
        ''' creation timestamp is a string, so its text format is whatever the caller supplies.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Selnero.TE.Services/NetsimAccess/RetrieveCommandSetLicenseFil"& _ 
            "e", RequestNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", ResponseNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function RetrieveCommandSetLicenseFile(ByVal userName As String, ByVal password As String, ByVal sku As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal uniqueKey() As Byte, ByVal commandSetDateTimeCreated As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Five values in declared order. Arguments copied from a retrieveCommandSet call must
            ' have sku and uniqueKey swapped.
            Dim results() As Object = Me.Invoke("RetrieveCommandSetLicenseFile", New Object() {userName, password, sku, uniqueKey, commandSetDateTimeCreated})
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Builds the same five-element request as the blocking form, so both paths must change
        ''' together if a parameter is added.
        ''' </summary>
        Public Function BeginRetrieveCommandSetLicenseFile(ByVal userName As String, ByVal password As String, ByVal sku As String, ByVal uniqueKey() As Byte, ByVal commandSetDateTimeCreated As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("RetrieveCommandSetLicenseFile", New Object() {userName, password, sku, uniqueKey, commandSetDateTimeCreated}, callback, asyncState)
        End Function
        
        Public Function EndRetrieveCommandSetLicenseFile(ByVal asyncResult As System.IAsyncResult) As Byte()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Returns a structured object instead of bytes or a scalar. XmlSerializer fills
        ''' ActivationResponse by matching the reply's child elements to that class's public fields.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Selnero.TE.Services/NetsimAccess/activateProductNonBEE", RequestNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", ResponseNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function activateProductNonBEE(ByVal userName As String, ByVal userPass As String, ByVal activationKey As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal uniqueKey() As Byte, ByVal sku As String) As ActivationResponse
            Dim results() As Object = Me.Invoke("activateProductNonBEE", New Object() {userName, userPass, activationKey, uniqueKey, sku})
            ' This is a reference cast, so a Nothing value yields Nothing, and callers must check
            ' before reading Message or UnlockCode.
            Return CType(results(0),ActivationResponse)
        End Function
        
        ''' <summary>
        ''' Carries userPass, activationKey, uniqueKey and sku in the same order as the blocking
        ''' call.
        ''' </summary>
        Public Function BeginactivateProductNonBEE(ByVal userName As String, ByVal userPass As String, ByVal activationKey As String, ByVal uniqueKey() As Byte, ByVal sku As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("activateProductNonBEE", New Object() {userName, userPass, activationKey, uniqueKey, sku}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Casts to ActivationResponse like the blocking form, with the same Nothing case.
        ''' </summary>
        Public Function EndactivateProductNonBEE(ByVal asyncResult As System.IAsyncResult) As ActivationResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ActivationResponse)
        End Function
        
        ''' <summary>
        ''' Returns a yes/no answer built from the same four inputs as retrieveCommandSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Selnero.TE.Services/NetsimAccess/isAuthorizedForContent", RequestNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", ResponseNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function isAuthorizedForContent(ByVal username As String, ByVal password As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal uniqueKey() As Byte, ByVal sku As String) As Boolean
            Dim results() As Object = Me.Invoke("isAuthorizedForContent", New Object() {username, password, uniqueKey, sku})
            ' Under VB conversion rules a Nothing value converts to False, so a missing answer
            ' cannot be told apart from a negative one.
            Return CType(results(0),Boolean)
        End Function
        
        Public Function BeginisAuthorizedForContent(ByVal username As String, ByVal password As String, ByVal uniqueKey() As Byte, ByVal sku As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("isAuthorizedForContent", New Object() {username, password, uniqueKey, sku}, callback, asyncState)
        End Function
        
        Public Function EndisAuthorizedForContent(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Takes the same inputs as isAuthorizedForContent but returns an Integer, so more than two
        ''' outcomes are possible. This class does not define what each value means.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Selnero.TE.Services/NetsimAccess/isAuthorizedForContent2", RequestNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", ResponseNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function isAuthorizedForContent2(ByVal username As String, ByVal password As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal uniqueKey() As Byte, ByVal sku As String) As Integer
            Dim results() As Object = Me.Invoke("isAuthorizedForContent2", New Object() {username, password, uniqueKey, sku})
            ' CType(Nothing, Integer) gives 0, so 0 is also the result when no value comes back.
            Return CType(results(0),Integer)
        End Function
        
        Public Function BeginisAuthorizedForContent2(ByVal username As String, ByVal password As String, ByVal uniqueKey() As Byte, ByVal sku As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("isAuthorizedForContent2", New Object() {username, password, uniqueKey, sku}, callback, asyncState)
        End Function
        
        Public Function EndisAuthorizedForContent2(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Takes no arguments and returns the decoded bytes of the reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Selnero.TE.Services/NetsimAccess/getCommandDatabaseHash", RequestNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", ResponseNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function getCommandDatabaseHash() As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Sends an empty argument array, like the other parameterless calls.
            Dim results() As Object = Me.Invoke("getCommandDatabaseHash", New Object(-1) {})
            Return CType(results(0),Byte())
        End Function
        
        Public Function BegingetCommandDatabaseHash(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getCommandDatabaseHash", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndgetCommandDatabaseHash(ByVal asyncResult As System.IAsyncResult) As Byte()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Second overload, following the same pattern as the sku overload of
        ''' retrieveLicenseServerCommandSet. MessageName getCommandDatabaseHash1 separates it for
        ''' Invoke, and the 2-suffixed element names are what appears on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Selnero.TE.Services/NetsimAccess/getCommandDatabaseHash2", RequestElementName:="getCommandDatabaseHash2", RequestNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", ResponseElementName:="getCommandDatabaseHash2Response", ResponseNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        <System.Web.Services.WebMethodAttribute(MessageName:="getCommandDatabaseHash1")>  _
        Public Function getCommandDatabaseHash(ByVal sku As String) As <System.Xml.Serialization.XmlElementAttribute("getCommandDatabaseHash2Result", DataType:="base64Binary")> Byte()
            ' Uses the MessageName so the sku overload is chosen rather than the parameterless
            ' one.
            Dim results() As Object = Me.Invoke("getCommandDatabaseHash1", New Object() {sku})
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' The 1 suffix keeps this asynchronous pair apart from the parameterless pair.
        ''' </summary>
        Public Function BegingetCommandDatabaseHash1(ByVal sku As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getCommandDatabaseHash1", New Object() {sku}, callback, asyncState)
        End Function
        
        Public Function EndgetCommandDatabaseHash1(ByVal asyncResult As System.IAsyncResult) As Byte()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Returns plain text; with no base64Binary mapping, the reply element's text is passed
        ''' back as is.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Selnero.TE.Services/NetsimAccess/getAssemblyVersion", RequestNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", ResponseNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function getAssemblyVersion() As String
            Dim results() As Object = Me.Invoke("getAssemblyVersion", New Object(-1) {})
            ' A String cast of Nothing stays Nothing, so callers should allow for a missing value.
            Return CType(results(0),String)
        End Function
        
        Public Function BegingetAssemblyVersion(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getAssemblyVersion", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndgetAssemblyVersion(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' The return attribute only renames the result element to getAssemblyVersion2Result and
        ''' sets no DataType, so the reply is read as ordinary text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Selnero.TE.Services/NetsimAccess/getAssemblyVersion2", RequestElementName:="getAssemblyVersion2", RequestNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", ResponseElementName:="getAssemblyVersion2Response", ResponseNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        <System.Web.Services.WebMethodAttribute(MessageName:="getAssemblyVersion1")>  _
        Public Function getAssemblyVersion(ByVal sku As String) As <System.Xml.Serialization.XmlElementAttribute("getAssemblyVersion2Result")> String
            ' Selects the sku overload through its MessageName getAssemblyVersion1.
            Dim results() As Object = Me.Invoke("getAssemblyVersion1", New Object() {sku})
            Return CType(results(0),String)
        End Function
        
        Public Function BegingetAssemblyVersion1(ByVal sku As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getAssemblyVersion1", New Object() {sku}, callback, asyncState)
        End Function
        
        Public Function EndgetAssemblyVersion1(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Puts productID first, then userName and password, unlike the other credential calls,
        ''' which begin with the user name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Selnero.TE.Services/NetsimAccess/customerPurchasedProduct", RequestNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", ResponseNamespace:="http://tempuri.org/Selnero.TE.Services/NetsimAccess", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function customerPurchasedProduct(ByVal productID As String, ByVal userName As String, ByVal password As String) As Integer
            ' The array keeps productID, userName, password in that order to match the parameters.
            Dim results() As Object = Me.Invoke("customerPurchasedProduct", New Object() {productID, userName, password})
            Return CType(results(0),Integer)
        End Function
        
        Public Function BegincustomerPurchasedProduct(ByVal productID As String, ByVal userName As String, ByVal password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("customerPurchasedProduct", New Object() {productID, userName, password}, callback, asyncState)
        End Function
        
        Public Function EndcustomerPurchasedProduct(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Like the other Integer results, a Nothing value comes back as 0.
            Return CType(results(0),Integer)
        End Function
    End Class
    
    ''' <summary>
    ''' The type attribute places this class in the service namespace, so XmlSerializer maps reply
    ''' elements in that namespace onto it.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/Selnero.TE.Services/NetsimAccess")>  _
    Public Class ActivationResponse
        
        ''' <summary>
        ''' Public fields are serialized as child elements named after them. A field whose element
        ''' is absent from the reply stays Nothing.
        ''' </summary>
        Public Message As String
        
        ''' <summary>
        ''' Filled the same way as Message. Both fields are independent strings, so either can be
        ''' present without the other.
        ''' </summary>
        Public UnlockCode As String
    End Class
End Namespace
