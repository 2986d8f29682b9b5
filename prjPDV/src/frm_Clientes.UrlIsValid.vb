' Checks whether a URL answers an HTTP request by sending it and treating any exception as
' invalid.
Imports System.ComponentModel.DataAnnotations
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.Validacoes
Imports Mivorio.Empresarial.Entities.Atributos

Partial Public Class frm_Clientes
    Inherits System.Windows.Forms.Form

    Function UrlIsValid(ByVal url As String) As Boolean
        ' Addresses starting with www get an http scheme so that WebRequest.Create can parse them.
        If url.ToLower().StartsWith("www.") Then
            url = "http://" + url

        End If
        Dim _Res As System.Net.HttpWebResponse = Nothing
        Try
            Dim _Req As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url)
            ' Error status codes throw, so only a successful response returns True.
            _Res = _Req.GetResponse()
            Return True
        Catch
            Return False
        Finally
            ' Runs after either Return, so the connection is released.
            If _Res IsNot Nothing Then _Res.Close()
        End Try
    End Function


End Class
