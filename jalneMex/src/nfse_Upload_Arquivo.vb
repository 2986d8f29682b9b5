' Sends a local file and a set of form fields to a URL as one multipart/form-data POST and returns
' the response body as text. HttpUploadFile writes each field in nvc, then the file part, then the
' closing boundary, and then reads the answer. It needs the six-argument constructor, since
' _headers is only set there and is enumerated unconditionally. Failures while getting or reading
' the response come back as an XML string (retorno/mensagem/codigo holding the exception message).
' Failures earlier, such as opening the request stream or the file, are not caught and reach the
' caller.
Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Runtime.CompilerServices
Imports System.Text

Public Class nfse_Upload_Arquivo

    ''' <summary>
    ''' Extra request headers, each copied onto the request before the body is written.
    ''' </summary>
    Private _headers As NameValueCollection

    Sub New()

    End Sub

    Sub New(_url As String, _arquivo As String, _parametro_arquivo As String, _contentType As String, _nvc As NameValueCollection, header As NameValueCollection)
        url = _url
        arquivo = _arquivo
        parametro_arquivo = _parametro_arquivo
        contentType = _contentType
        nvc = _nvc
        _headers = header
    End Sub

#Region "Métodos"

    Property url As String
    Property arquivo As String
    Property parametro_arquivo As String
    Property contentType As String
    ''' <summary>
    ''' Form fields sent as separate parts ahead of the file part.
    ''' </summary>
    Property nvc As NameValueCollection

    Public Function HttpUploadFile() As String

        ' One fixed boundary is used for every part and for the trailer.
        Dim boundary As [String] = "---------------------------"
        Dim resultado As String
        ' The leading CRLF lets this delimiter also end the content of the part before it.
        Dim boundarybytes As Byte() = Encoding.ASCII.GetBytes("" + vbCr & vbLf & "--" & boundary & "" + vbCr & vbLf)
        Dim wr As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
        wr.ContentType = "multipart/form-data; boundary=" & boundary
        wr.Method = "POST"
        wr.KeepAlive = True
        wr.Credentials = CredentialCache.DefaultCredentials
        For Each headerKey As String In _headers.Keys
            wr.Headers.Add(headerKey, _headers(headerKey))
        Next
        ' Headers and content type have to be set before this call, because the request stream is
        ' opened here.
        Dim rs As Stream = wr.GetRequestStream()
        Dim formdataTemplate As String = "Content-Disposition: form-data; name=""{0}""" + vbCr & vbLf & vbCr & vbLf & "{1}"
        ' Each field becomes a delimiter, a Content-Disposition line, a blank line and the value,
        ' encoded as UTF-8.
        For Each key As String In nvc.Keys
            rs.Write(boundarybytes, 0, boundarybytes.Length)
            Dim formitem As String = String.Format(formdataTemplate, key, nvc(key))
            Dim formitembytes As Byte() = Encoding.UTF8.GetBytes(formitem)
            rs.Write(formitembytes, 0, formitembytes.Length)
        Next
        rs.Write(boundarybytes, 0, boundarybytes.Length)
        ' The file part is named by parametro_arquivo, and its filename is the path in arquivo
        ' exactly as given.
        Dim headerTemplate As String = "Content-Disposition: form-data; name=""{0}""; filename=""{1}""" + vbCr & vbLf & "Content-Type: {2}" + vbCr & vbLf & vbCr & vbLf
        Dim header As String = String.Format(headerTemplate, parametro_arquivo, arquivo, contentType)
        Dim headerbytes As Byte() = Encoding.UTF8.GetBytes(header)
        rs.Write(headerbytes, 0, headerbytes.Length)
        Dim fileStream As New FileStream(arquivo, FileMode.Open, FileAccess.Read)
        Dim buffer As Byte() = New Byte(4095) {}
        Dim bytesRead As Integer = 0
        ' InlineAssignHelper lets the byte count be stored and tested in one expression; the loop
        ' stops when Read returns 0 at end of file.
        While (InlineAssignHelper(bytesRead, fileStream.Read(buffer, 0, buffer.Length))) <> 0
            rs.Write(buffer, 0, bytesRead)
        End While
        fileStream.Close()
        ' The trailing "--" after the boundary marks the last part of the body.
        Dim trailer As Byte() = Encoding.ASCII.GetBytes("" + vbCr & vbLf & "--" & boundary & "--" + vbCr & vbLf)
        rs.Write(trailer, 0, trailer.Length)
        ' Closing the stream completes the body, which has to happen before GetResponse.
        rs.Close()

        Dim resposta As WebResponse = Nothing
        Try
            resposta = wr.GetResponse()
            Dim resSR As Stream = resposta.GetResponseStream()
            Dim firstAttempt As String = String.Empty

            ' The response is buffered into memory and decoded as UTF-8 only when there is a
            ' readable stream with at least one byte.
            If resSR IsNot Nothing AndAlso resSR.CanRead Then
                Using ms As New MemoryStream()
                    resSR.CopyTo(ms)
                    ms.Position = 0
                    If ms.Length > 0 Then
                        Using sr As New StreamReader(ms, Encoding.UTF8)
                            firstAttempt = sr.ReadToEnd()
                        End Using
                    End If
                End Using
            End If

            If Not String.IsNullOrWhiteSpace(firstAttempt) Then
                resultado = firstAttempt
            Else
                ' When the first read gave nothing but whitespace, the response is requested again
                ' from the same request and read with StreamReader's default encoding.
                resSR = wr.GetResponse().GetResponseStream()
                With resSR
                    Dim sROut As New StreamReader(resSR)
                    resultado = sROut.ReadToEnd()
                End With

            End If
        Catch EX As Exception
            ' An HTTP error status raised by GetResponse also ends up here, so callers always
            ' receive a string, shaped as XML in this case.
            Dim doc As New XDocument(
                                New XElement("retorno",
                                New XElement("mensagem",
                                New XElement("codigo", EX.Message))))
            resultado = doc.Document.ToString
        Finally
            ' The answer is closed, or its connection stays taken and later uploads to the same
            ' host wait for a free one until they time out.
            If resposta IsNot Nothing Then resposta.Close()
            wr = Nothing
        End Try
        Return resultado
    End Function

    ''' <summary>
    ''' Assigns value to target through ByRef and returns it, so an assignment can be used as an
    ''' expression.
    ''' </summary>
    Private Shared Function InlineAssignHelper(Of T)(ByRef target As T, value As T) As T
        target = value
        Return value
    End Function

#End Region

End Class
