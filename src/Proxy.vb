Imports System.Net
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web.Services
Imports log4net

''' <summary>
''' ComClass exposes this class to COM, using the three GUIDs below as its class, interface and
''' events identifiers.
''' </summary>
<ComClass(Proxy.ClassId, Proxy.InterfaceId, Proxy.EventsId)> _
Public Class Proxy

    Public Const ClassId As String = "3C4F51C5-066A-41E9-BCA2-8955F710F5BB"
    Public Const InterfaceId As String = "C50A6F61-97F6-4BD4-BDC0-7045467E4CE3"
    Public Const EventsId As String = "945ECA86-CB44-4368-9E78-DFC16E8B366E"



    Private Shared ReadOnly log As ILog = LogManager.GetLogger(GetType(Proxy))


    ''' <summary>
    ''' Sets the proxy and a Timeout of 10000 on a Helpers.Helpers client, then calls its
    ''' testProxySettings. Any exception is replaced by a generic connection message with no inner
    ''' exception, so callers see only that message.
    ''' </summary>
    Public Function testProxySettings(ByVal proxy As IWebProxy) As Boolean
        Dim server As New Helpers.Helpers
        Try
            server.Proxy = proxy
            server.Timeout = 10000
            Return server.testProxySettings
        Catch ex As Exception
            Throw New Exception("There was an error connecting to the server.  Please check your Internet connection and try again.")
        End Try
    End Function


End Class
