' Stand-in for the COM object WinHttp.WinHttpRequest.5.1 (WinHTTP): just the members the status
' window calls, making a real HTTP request with .NET's HttpWebRequest. CreateObject finds it by
' its ProgId.
Imports System.Net
Imports System.Runtime.InteropServices

Namespace WinHttp

    <ProgId("WinHttp.WinHttpRequest.5.1")>
    Public Class WinHttpRequest
        Private request As HttpWebRequest
        Private responseStatus As Integer
        Private timeouts As Integer() = {0, 60000, 30000, 30000}

        ''' <summary>Resolve, connect, send and receive timeouts in milliseconds.</summary>
        Public Sub SetTimeouts(ByVal resolveTimeout As Integer, ByVal connectTimeout As Integer, ByVal sendTimeout As Integer, ByVal receiveTimeout As Integer)
            timeouts = {resolveTimeout, connectTimeout, sendTimeout, receiveTimeout}
        End Sub

        ''' <summary>Raises for a URL that can't be opened.</summary>
        Public Sub Open(ByVal method As String, ByVal url As String, Optional ByVal asynchronous As Boolean = False)
            request = CType(WebRequest.Create(url), HttpWebRequest)
            request.Method = method
        End Sub

        Public Sub SetRequestHeader(ByVal header As String, ByVal value As String)
            If String.Equals(header, "User-Agent", StringComparison.OrdinalIgnoreCase) Then
                request.UserAgent = value
            Else
                request.Headers(header) = value
            End If
        End Sub

        ''' <summary>Raises when the connection fails or times out; an error status is kept as Status.</summary>
        Public Sub Send()
            ' The resolve, connect and send phases all lie before the response arrives.
            request.Timeout = timeouts(0) + timeouts(1) + timeouts(2) + timeouts(3)
            request.ReadWriteTimeout = timeouts(3)
            Try
                Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                    responseStatus = CInt(response.StatusCode)
                End Using
            Catch ex As WebException When ex.Status = WebExceptionStatus.ProtocolError
                Using response As HttpWebResponse = CType(ex.Response, HttpWebResponse)
                    responseStatus = CInt(response.StatusCode)
                End Using
            End Try
        End Sub

        Public ReadOnly Property Status As Integer
            Get
                Return responseStatus
            End Get
        End Property
    End Class

End Namespace
