Option Strict Off
Option Explicit On

Namespace Helpers

    ''' <summary>
    ''' SOAP client for the Helpers service; the binding name and namespace set here go into the
    ''' requests it sends.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="HelpersSoap", [Namespace]:="http://tempuri.org/Selnero.TE.Services/Helpers")>  _
    Public Class Helpers
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New
            ' An app setting with this key replaces the built-in address whenever it is present.
            Dim urlSetting As String = System.Configuration.ConfigurationManager.AppSettings("CytaFen.Helpers.Helpers")
            If (Not (urlSetting) Is Nothing) Then
                Me.Url = String.Concat(urlSetting, "")
            Else
                Me.Url = "http://licensing.example/test/Helpers.asmx"
            End If
        End Sub

        ''' <summary>
        ''' The SOAPAction header carries this value; the service picks the method from its last
        ''' segment. Bare, literal style with no parameters means the request body is empty.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Selnero.TE.Services/Helpers/testProxySettings", RequestNamespace:="http://tempuri.org/Selnero.TE.Services/Helpers", ResponseNamespace:="http://tempuri.org/Selnero.TE.Services/Helpers", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function testProxySettings() As Boolean
            ' Invoke serializes no arguments and returns the parsed response parts; the first one
            ' holds the Boolean result element, which CType unboxes.
            Dim results() As Object = Me.Invoke("testProxySettings", New Object(-1) {})
            Return CType(results(0),Boolean)
        End Function
    End Class
End Namespace
