Imports System.IO

Partial Public Class frm_SATCFe_Transmitir

    ''' <summary>
    ''' The 44-digit access key of the CF-e of sale codCupom: cUF of the branch, AAMM, issuer CNPJ,
    ''' model 59, the SAT serial (the PDV's printer number), nCF and cNF from the sale code, and the
    ''' module-11 check digit. Empty when the branch's state or the CNPJ is missing.
    ''' </summary>
    Private Function GeraChave(cfe As nMivorio.SATCFe.CFe.CFe, codCupom As Long, numeroSerie As Object) As String
        Dim cUF As String = New nfe().UF_N(frm_Principal.st_UF.Text)
        Dim cnpj As String = New String((cfe.infCFe.emit.CNPJ & "").Where(AddressOf Char.IsDigit).ToArray())
        If cUF = "" OrElse cnpj = "" Then Return ""

        Dim chave As String = cUF & Now.ToString("yyMM") & cnpj.PadLeft(14, "0"c) & "59" &
                              Val(numeroSerie & "").ToString("000000000") & (codCupom Mod 1000000).ToString("000000") &
                              (codCupom Mod 1000000).ToString("000000")
        Dim soma As Integer = 0, peso As Integer = 2
        For i As Integer = chave.Length - 1 To 0 Step -1
            soma += Val(chave(i)) * peso
            peso = If(peso = 9, 2, peso + 1)
        Next
        Return chave & If(soma Mod 11 < 2, 0, 11 - soma Mod 11)
    End Function

    ''' <summary>Stores the CF-e file in TBL_PDV of the sale: tipo 0 the sale's XML, 1 the cancellation's.</summary>
    Private Sub Grava_XML_DataBase(codCupom As Long, caminho As String, tipo As Integer)
        ExecutarComando("UPDATE dbo.TBL_PDV SET " & If(tipo = 1, "IM_XML_CANCELAMENTO", "IM_XML") & " = ? WHERE CD_PDV = ?",
                        File.ReadAllText(caminho), codCupom)
    End Sub

End Class
