Imports ZXing

''' <summary>
''' The NF-e/CF-e routines of the program (class nfe). Here: the images the SAT CF-e DANFE prints,
''' drawn with the served ZXing.Net package: the Code 128 barcode of the 44-digit access key and the
''' QR code the SAT returned for the sale (TBL_PDV.DS_QRCODE_SAT; the key itself when none is stored).
''' </summary>
Partial Public Class nfe

    Private Sub Gravar_Imagem(ByVal Formato As BarcodeFormat, ByVal Conteudo As String, ByVal Largura As Integer, ByVal Altura As Integer, ByVal Caminho As String)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Caminho))
        Dim Escritor As New BarcodeWriter With {.Format = Formato, .Options = New Common.EncodingOptions With {.Width = Largura, .Height = Altura, .Margin = 0, .PureBarcode = True}}
        Using Imagem As Drawing.Bitmap = Escritor.Write(Conteudo)
            Imagem.Save(Caminho, Drawing.Imaging.ImageFormat.Jpeg)
        End Using
    End Sub

    ''' <summary>
    ''' Code 128 barcode of the CF-e access key (digits only), saved as JPEG at Caminho.
    ''' </summary>
    Public Sub Gera_Codigo_Barra_SAT(ByVal Chave As String, ByVal Caminho As String)
        Try
            Dim Digitos As String = New String(If(Chave, "").Where(AddressOf Char.IsDigit).ToArray())
            If Digitos = "" Then Exit Sub
            Gravar_Imagem(BarcodeFormat.CODE_128, Digitos, 900, 90, Caminho)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' QR code of the CF-e, saved as JPEG at Caminho: the QR text the SAT returned for the sale of
    ''' this key, or the key when the sale holds none.
    ''' </summary>
    Public Sub Gera_QRCode_SAT(ByVal Chave As String, ByVal Caminho As String)
        Try
            Dim Digitos As String = New String(If(Chave, "").Where(AddressOf Char.IsDigit).ToArray())
            If Digitos = "" Then Exit Sub
            Dim Conteudo As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_QRCODE_SAT", "TBL_PDV", "NR_CHAVE_NFE LIKE '%" & Digitos & "'", "", "", False)
            Gravar_Imagem(BarcodeFormat.QR_CODE, If(Trim(Conteudo) = "", Digitos, Conteudo), 300, 300, Caminho)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Sub

End Class
