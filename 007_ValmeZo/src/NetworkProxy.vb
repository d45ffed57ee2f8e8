' Holds proxy settings and applies the one stored in Config.Common.Proxy to the process-wide
' WebRequest.DefaultWebProxy. It also produces a text describing the proxy in effect.
' ConfigureProxy writes that global default. In Auto mode, CurrentProxyDescription reads the
' default back, so its answer reflects the last assignment to DefaultWebProxy. Both shared methods
' treat a missing configuration exactly like Auto.
Imports System.Net
Imports ValmeZo.Language

Public Class NetworkProxy
    Implements INetworkProxy

    ''' <summary>
    ''' New instances start in Auto mode, under which neither shared method reads Address.
    ''' </summary>
    Public Sub New()
        ProxyType = ProxyTypes.Auto
        Address = "http://1.2.3.4"
    End Sub

    Public Property ProxyType As ProxyTypes _
   Implements INetworkProxy.ProxyType


    Public Property Address As String Implements INetworkProxy.Address
    Public Property Username As String Implements INetworkProxy.Username
    Public Property Password As String Implements INetworkProxy.Password
    Public Property Domain As String Implements INetworkProxy.Domain
    Public Property Port As Int32 Implements INetworkProxy.Port

    ''' <summary>
    ''' Translates current proxy info to actual WebRequest.DefaultWebProxy
    ''' </summary>
    Public Shared Sub ConfigureProxy()
        Dim proxy = Config.Common.Proxy
        ' Nothing and Auto both defer to the operating system's proxy settings.
        If proxy Is Nothing OrElse proxy.ProxyType = ProxyTypes.Auto Then
            WebRequest.DefaultWebProxy = WebRequest.GetSystemWebProxy()
        ElseIf proxy.ProxyType = ProxyTypes.Proxy Then
            ' The port is appended after a colon, e.g. Port 8080 adds ":8080". A result that is
            ' not a well-formed absolute URI leaves the current default proxy untouched. The True
            ' argument bypasses the proxy for local addresses.
            Dim addr = proxy.Address & ":" & proxy.Port
            If Uri.IsWellFormedUriString(addr, UriKind.Absolute) Then
                WebRequest.DefaultWebProxy = New WebProxy(addr, True)
            End If
            ' Credentials go onto whichever default proxy is current after the step above, with
            ' Domain passed as the credential domain.
            WebRequest.DefaultWebProxy.Credentials = New NetworkCredential(proxy.Username, proxy.Password, proxy.Domain)
        Else 'No proxy
            ' Nothing makes WebRequest-based calls connect directly.
            WebRequest.DefaultWebProxy = Nothing
        End If
        ' Applied in every mode, so requests send their body without first waiting for a
        ' 100-Continue reply.
        ServicePointManager.Expect100Continue = False
    End Sub

    Public Shared Function CurrentProxyDescription() As String
        Dim proxy = Config.Common.Proxy
        If proxy Is Nothing OrElse proxy.ProxyType = ProxyTypes.Auto Then
            ' Asks the active default proxy which proxy it would use for a known server URI.
            ' GetProxy returns that same URI when the request bypasses the proxy, so that case,
            ' like having no proxy object, reports WithoutProxy.
            Dim checkUri = SydadexServerAnalysisInfo.DemoServerUri
            Dim proxyUri As Uri = Nothing
            If WebRequest.DefaultWebProxy IsNot Nothing Then
                proxyUri = WebRequest.DefaultWebProxy.GetProxy(checkUri)
            End If
            If proxyUri Is Nothing OrElse proxyUri.Equals(checkUri) Then
                Return Literals.WithoutProxy
            Else
                Return proxyUri.AbsoluteUri
            End If
        ElseIf proxy.ProxyType = ProxyTypes.Proxy Then
            ' Reports the configured address only, without the port.
            Return proxy.Address
        Else
            Return Literals.WithoutProxy
        End If
    End Function

End Class
