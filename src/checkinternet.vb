' Sends a web request to the project's site. Any response returns True, and any exception, such as
' no network, a failed name lookup or an HTTP error status, returns False.
Imports System.Net
Module checkinternet

    Public Function IsConnectionAvailable() As Boolean ' returns True if connection is available 
        Try
            Dim objUrl As New System.Uri("http://www.brariren.org/")
            Dim objWebReq As System.Net.WebRequest
            objWebReq = System.Net.WebRequest.Create(objUrl)
            Dim objResp As System.Net.WebResponse
            objResp = objWebReq.GetResponse
            objResp.Close()
            objWebReq = Nothing
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


End Module
