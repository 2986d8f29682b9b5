' Turns a stored point-of-sale coupon into a billing note by copying rows with INSERT ... SELECT
' statements. CadastrarNotaFiscal copies the TBL_PDV header and hands the returned note code to
' CadastrarItensNotaFiscal, which copies the matching TBL_PDV_ITENS rows under it. GravarMD5 runs
' on the item rows first, then on the header, each filtered by CD_LANCAMENTO.
Imports System.Text

Public Class NotaFiscalCupom

    Public Function CadastrarNotaFiscal(ByVal codigoCupom As Integer, numeroDocumento As Integer, ByVal numeroSerie As Integer) As Integer
        Dim repositorio As New Mivorio.Empresarial.Repositorio.RepositorioBase
        Dim str As New StringBuilder
        str.AppendLine("INSERT INTO TBL_NOTAS_FATURAMENTO(CD_EMPRESA,CD_FILIAL,CD_CLIENTE,CD_FORMA_PAGAMENTO,CD_STATUS,CD_VENDEDOR,CD_USUARIO,CD_USUARIOAT," & _
                       "DT_EMISSAO     ,DT_SAIDA       ,DT_CADASTRO    ,DT_ATUALIZACAO,NR_DOCUMENTO       ,NR_ITENS,VL_PRODUTOS ,VL_TOTAL      ,VL_BASE_ICMS,NR_SERIE_NF  ,CD_CARTEIRA,CD_FRETE) ")
        ' Status is fixed at 2 and freight at 0, the coupon date fills all four date columns, and
        ' the coupon's user is written as both creator and updater.
        str.AppendLine(String.Format("                           SELECT CD_EMPRESA,CD_FILIAL,CD_CLIENTE,CD_FORMA_PAGAMENTO,2        ,CD_VENDEDOR,CD_USUARIO,CD_USUARIO  ,DT_CUPOM_FISCAL,DT_CUPOM_FISCAL,DT_CUPOM_FISCAL,DT_CUPOM_FISCAL ,{0},NR_ITENS,VL_MATERIAIS,VL_TOTAL_CUPOM,VL_BASE_ICMS,{1},CD_CARTEIRA,0 FROM TBL_PDV WHERE CD_PDV = {2}", numeroDocumento, numeroSerie, codigoCupom))
        ' The value Inserir returns becomes the CD_LANCAMENTO of every copied item and the filter
        ' for both MD5 calls.
        Dim codigoNota As Integer = repositorio.Inserir(str.ToString)

        CadastrarItensNotaFiscal(codigoNota, codigoCupom)
        GravarMD5(String.Format("CD_LANCAMENTO = {0}", codigoNota), "TBL_NOTAS_FATURAMENTO", "")


        Return codigoNota
    End Function

    Private Sub CadastrarItensNotaFiscal(ByVal codigoLancamentoNota As Integer, ByVal codigoCupom As Integer)
        Dim StrItens As New StringBuilder
        ' The item count comes from the coupon header, not from counting TBL_PDV_ITENS rows.
        Dim numeroItens As Integer = Funcoes.retornarValorConsulta(Of Integer)(String.Format("select NR_ITENS FROM TBL_PDV where CD_PDV = {0}", codigoCupom), 0, False)

        ' Items are read by CD_ITEM from 1 up to the count: with NR_ITENS = 3, items 1, 2 and 3
        ' are copied, and a count of 0 copies none.
        For i As Integer = 1 To numeroItens
            StrItens.AppendLine("INSERT INTO TBL_NOTAS_FATURAMENTO_ITENS(CD_LANCAMENTO         ,CD_ITEM,CD_MATERIAL,CD_CME,DS_UNIDADE,DS_SITTRIBUTARIA,DS_NATUREZA,DS_CFOP,DS_CME,NR_QUANTIDADE,VL_UNITARIO,VL_TOTAL,Al_ICMS,AL_PIS,AL_COFINS,PR_COMISSAO,PR_DESCONTO,VL_BASE_ICMS,VL_BASE_ICMS_SUBST,Vl_PIS,Vl_COFINS,VL_COMISSAO,VL_DESCONTO_ITEM,VL_ACRESCIMO_ITEM,CD_VENDEDOR,CD_USUARIO      ,CD_USUARIOAT    ,DS_MATERIAL,DT_ATUALIZACAO)")
            ' Seller is fixed at 1, the current user fills both user columns, and the server date
            ' and time are fetched again for each item.
            StrItens.AppendLine(String.Format("                                SELECT {0},CD_ITEM,CD_MATERIAL,CD_CME,DS_UNIDADE,DS_SITTRIBUTARIA,DS_NATUREZA,DS_CFOP,DS_CME,NR_QUANTIDADE,VL_UNITARIO,VL_TOTAL,Al_ICMS,AL_PIS,AL_COFINS,PR_COMISSAO,PR_DESCONTO,VL_BASE_ICMS,VL_BASE_ICMS_SUBST,Vl_PIS,Vl_COFINS,VL_COMISSAO,VL_DESCONTO_ITEM,VL_ACRESCIMO_ITEM,1          ,{1},{2},DS_MATERIAL,'{3}'  FROM TBL_PDV_ITENS WHERE CD_PDV = {4} AND CD_ITEM = {5}", codigoLancamentoNota, Variaveis.Codigo_Usuario, Variaveis.Codigo_Usuario, Busca_DataHora_Servidor(4), codigoCupom, i))
            ConexaoBd.CnBanco.Execute(StrItens.ToString)
            ' Clearing keeps each Execute to a single statement, so earlier items are not inserted
            ' twice.
            StrItens.Clear()
        Next

        GravarMD5(String.Format("CD_LANCAMENTO = {0}", codigoLancamentoNota), "TBL_NOTAS_FATURAMENTO_ITENS", "")
    End Sub

End Class
