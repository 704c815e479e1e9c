''' <summary>
''' Runs the Proxy and NetsimAccess clients against the local SOAP service from Stubs. xUnit builds
''' a new instance for each test, so each test gets its own service on a fresh port: the constructor
''' starts it and Dispose stops it. The service replies according to the SOAPAction header, so the
''' tests check how the clients parse those replies and how they report refusals and connection
''' failures.
''' </summary>
Public Class ServiceTests
    Implements IDisposable

    ''' <summary>
    ''' Field initializers run before the constructor body, so the port is chosen and the service is
    ''' built before Start is called.
    ''' </summary>
    Private ReadOnly port As Integer = FreePort()
    Private ReadOnly standIn As New Stubs.ServiceStandIn(port)

    Public Sub New()
        standIn.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        standIn.Stop()
    End Sub

    Private Shared Function FreePort() As Integer
        ' Binding to port 0 lets the system pick an unused port, which is read and then released.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = DirectCast(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    <Fact>
    Public Sub ProxyReachesTheHelperServiceOrSaysItCannot()
        ' The service answers for any host name, so a request sent through it as a proxy reaches
        ' testProxySettings and gets true.
        Assert.True(New Proxy().testProxySettings(New WebProxy("http://127.0.0.1:" & port)))
        Dim failure As Exception = Assert.Throws(Of Exception)(
            Function() New Proxy().testProxySettings(New WebProxy("http://127.0.0.1:" & FreePort())))
        Assert.Equal("There was an error connecting to the server.  Please check your Internet connection and try again.", failure.Message)
    End Sub

    <Fact>
    Public Sub LicenceServiceRefuses()
        Dim service As New NetsimAccess.NetsimAccess
        ' The service ignores the path and dispatches only on SOAPAction, so any path on this port
        ' works.
        service.Url = "http://127.0.0.1:" & port & "/test/NetsimAccess.asmx"
        Dim uniqueKey As Byte() = Encryption.getRijndaelKey("sku1")
        Assert.False(service.isAuthorizedForContent("user", "pass", uniqueKey, "sku1"))
        Assert.False(service.EndisAuthorizedForContent(service.BeginisAuthorizedForContent("user", "pass", uniqueKey, "sku1", Nothing, Nothing)))
        Assert.Equal(0, service.isAuthorizedForContent2("user", "pass", uniqueKey, "sku1"))
        Assert.Equal(0, service.customerPurchasedProduct("sku1", "user", "pass"))
        Dim activation As NetsimAccess.ActivationResponse = service.activateProductNonBEE("user", "pass", "key", uniqueKey, "sku1")
        Assert.Contains("refused", activation.Message)
        ' The reply holds only a Message element, so UnlockCode stays Nothing.
        Assert.Null(activation.UnlockCode)
        Dim fault As Exception = Assert.Throws(Of Web.Services.Protocols.SoapException)(
            Function() service.retrieveLicenseServerCommandSet("sku1"))
        Assert.Contains("licence is refused", fault.Message)
    End Sub

End Class
