' Builds the pipe-delimited text lines of SPED Fiscal records C170, 0205, 0210, H005, 0220 and
' 0175 for the export form. Each function turns a list or single entity into lines that open with
' "|", close with "|" and end with a newline, and returns them for the caller to join into the
' file. Most functions also raise a line counter passed ByRef, so the caller's running totals
' follow what was written. The H005 builder instead reads the inventory date from the form and
' returns a StringBuilder. The C170 and 0220 builders vary their columns by the layout version
' string.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports QAssinador
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.IntegracaoTributario.Modelo
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.SPED.Fiscal
Imports Mivorio.Empresarial.SpedFiscal.Servicos
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.CoolBar

Partial Public Class frm_Exportar_SPED_Fiscal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes one C170 item line per element of registroC170, in list order. contadorLinhasC and
    ''' contadorLinhasC170 are raised once per line written, and an empty list returns "" and leaves
    ''' both counters unchanged.
    ''' </summary>
    Private Function GerarLinhasBlocoC170NFCe(registroC170 As List(Of NFCeBlocoC170), xServicos170 As Boolean,
                                              codigoProdutoNfe As Long, xC170ExtensaoCTB As Boolean, ByVal versaoLayout As String, ByRef contadorLinhasC As Integer, ByRef contadorLinhasC170 As Integer)

        Dim sb As New StringBuilder
        ' Sequential item number used for field 02 when xServicos170 is set: the first line gets
        ' 1, the second 2, and so on, whatever CodigoItem holds.
        Dim contador As Integer = 1

        For Each r In registroC170

            sb.Append("|")
            sb.Append("C170")               '01
            sb.Append("|")

            If xServicos170 Then
                sb.Append(contador)         '02
            Else
                sb.Append(r.CodigoItem)         '02
            End If

            sb.Append("|")
            ' When codigoProdutoNfe is 1 or the item has GeraNfce set, field 03 takes the
            ' identification code; otherwise it takes the material code.
            If codigoProdutoNfe = 1 OrElse r.GeraNfce Then
                sb.Append(r.CodigoIdentificacao)             '03
            Else
                sb.Append(r.CodigoMaterial)             '03
            End If

            sb.Append("|")

            ' Runs of spaces collapse to one and any "|" is removed, because a stray pipe would
            ' add a column to the line.
            Dim DescricaoMaterial = Regex.Replace(r.DescricaoMaterial, " +", " ")
            DescricaoMaterial = DescricaoMaterial.Replace("|", "")
            DescricaoMaterial = Funcoes.RemoveCaracteresEspecieiasInicioFim(DescricaoMaterial)
            sb.Append(Trim(DescricaoMaterial))     '04

            sb.Append("|")
            sb.Append(Format(r.QuantidadeMaterial, "F5"))     '05

            sb.Append("|")
            sb.Append(Trim(Regex.Replace(r.UnidadeMedidaMaterial, " +", " ")))    '06
            sb.Append("|")
            sb.Append(Format(r.ValorTotal, "F2"))  '07
            sb.Append("|")
            sb.Append(r.ValorDesconto) '08

            sb.Append("|")
            ' The flag maps inversely: XEstoque True writes "0" and False writes "1".
            If r.XEstoque Then  '09
                sb.Append("0")
            Else
                sb.Append("1")
            End If

            sb.Append("|")
            sb.Append(r.SituacaoTributaria) '10

            sb.Append("|")
            sb.Append(Trim(Replace(r.DescricaoCfop, ".", ""))) '11

            sb.Append("|")
            If xC170ExtensaoCTB Then    '12
                ' Field 12 is the CFOP without dots plus one extension suffix. The payment-form
                ' extension wins when it is not Nothing; otherwise CodigoTipoPagamento 0 picks the
                ' cash extension and any other value picks DescricaoExtensao. Spaces are then
                ' removed, so CFOP "5.102" with suffix "X" becomes "5102X".
                Dim xCFOP As String = Replace(r.DescricaoCfop, ".", "")
                If Not IsNothing(r.DescricaoExtensaoContabilFormaPagamento) Then
                    xCFOP = xCFOP & r.DescricaoExtensaoContabilFormaPagamento
                ElseIf r.CodigoTipoPagamento = 0 Then
                    xCFOP = xCFOP & r.DescricaoExtensaoContabilAVista
                Else
                    xCFOP = xCFOP & r.DescricaoExtensao
                End If
                sb.Append(Trim(Replace(xCFOP, " ", "")))
            Else
                sb.Append(Trim(Replace(r.DescricaoCfop, " ", ""))) ' 12 
            End If

            sb.Append("|")
            sb.Append(r.ValorBaseIcms) '13

            sb.Append("|")
            ' ICMS rate and value are written as the sums of ICMS and FCP, for example rate 18
            ' plus FCP 2 gives 20.00.
            sb.Append(Format(r.AliquotaIcms + r.AliquotaFcp, "F2")) '14

            sb.Append("|")
            sb.Append(Format(r.ValorIcms + r.ValorFcp, "F2")) '15

            sb.Append("|")
            sb.Append(r.ValorBaseIcmsSubst) '16

            sb.Append("|")
            sb.Append(r.AliquotaIcmsSubst) '17

            sb.Append("|")
            sb.Append(Format(r.ValorIcmsSubst, "F2")) '18

            sb.Append("|")
            If r.XApuracaoIpi Then
                sb.Append("1") '19
            Else
                sb.Append("0") '19
            End If

            sb.Append("|")
            ' CDbl followed by the "00" format pads a one-digit code, so CST "0" becomes "00".
            sb.Append(Format(CDbl(r.CodigoSituacaoTribIpi), "00")) '20

            sb.Append("|")
            sb.Append("") '21

            sb.Append("|")
            sb.Append(r.ValorBaseIpi) '22

            sb.Append("|")
            sb.Append(r.AliquotaIpi) '23

            sb.Append("|")
            sb.Append(r.ValorIpi) '24

            sb.Append("|")
            sb.Append(Format(CDbl(r.CstPisSaida), "00")) '25

            sb.Append("|")

            ' When ValorPis is 0, fields 26, 28 and 29 are written as "0", "0,00" and "0",
            ' whatever the base and rate hold.
            If r.ValorPis = 0 Then
                sb.Append("0") '26
            Else
                sb.Append(Format(CDbl(r.ValorBasePis), "F2")) '26
            End If

            sb.Append("|")
            sb.Append(Format(CDbl(r.AliquotaPis), "F2")) '27

            sb.Append("|")
            If r.ValorPis = 0 Then '28
                sb.Append("0,00")
            Else
                ' Field 28 carries the item quantity, to three decimals, only when the PIS CST is
                ' 3. Every other CST writes "0,00".
                If CDbl(r.CstPisSaida) = 3 Then
                    sb.Append(Format(r.QuantidadeMaterial, "F3"))
                Else
                    sb.Append("0,00")
                End If
            End If

            sb.Append("|")
            If r.ValorPis = 0 Then '' 29
                sb.Append("0")
            Else
                ' Field 29 holds the rate as a fraction: AliquotaPis 1.65 divided by 100 is
                ' written as 0.0165 to four decimals.
                sb.Append(Format(CDbl(r.AliquotaPis / 100), "F4"))
            End If
            sb.Append("|")
            sb.Append(Format(CDbl(r.ValorPis), "F2")) '30

            sb.Append("|")
            sb.Append(Format(CDbl(r.CstCofinsSaida), "00")) '31

            sb.Append("|")

            ' The COFINS fields 32 to 36 follow the same zero-value and CST 3 rules as the PIS
            ' fields above.
            If r.ValorCofins = 0 Then
                sb.Append("0") '32
            Else
                sb.Append(Format(CDbl(r.ValorBaseCofins), "F2")) '32
            End If

            sb.Append("|")
            sb.Append(Format(CDbl(r.AliquotaCofins), "F2")) '33
            sb.Append("|")

            If r.ValorCofins = 0 Then '34
                sb.Append("0,00")
            Else
                If r.CstCofinsSaida = 3 Then
                    sb.Append(Format(r.QuantidadeMaterial, "F3"))
                Else
                    sb.Append("0,00")
                End If
            End If


            sb.Append("|")

            If r.ValorCofins = 0 Then   '35
                sb.Append("0")
            Else
                sb.Append(Format(CDbl(r.AliquotaCofins / 100), "F4"))
            End If

            sb.Append("|")

            sb.Append(Format(CDbl(r.ValorCofins), "F2")) '36
            sb.Append("|")
            sb.Append("") '37
            sb.Append("|")

            ' Field 38 is added only when the layout version parses to a number above 12. "013"
            ' gives 13 and adds the field, while "012" does not. A non-numeric version makes
            ' Convert.ToInt16 throw.
            If Convert.ToInt16(versaoLayout) > 12 Then
                sb.Append("0,00") ' 38
                sb.Append("|")
            End If


            sb.AppendLine()
            contador += 1
            contadorLinhasC += 1
            contadorLinhasC170 += 1
        Next

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Writes the 0205 line for a product's previous description, dated from DataLogAnterior to
    ''' DataLog. A Nothing log returns "" and leaves contadorLinhas unchanged.
    ''' </summary>
    Friend Shared Function GerarLinhasBloco205(ByRef logAlteracao As ProdutoLog, gerarBlocoAuxiliar As Boolean, ByRef contadorLinhas As Integer) As String

        If logAlteracao IsNot Nothing Then
            Dim sb As New StringBuilder
            sb.Append("|")
            sb.Append("0205")    '01 - REG
            sb.Append("|")
            sb.Append(Trim(logAlteracao.ValorAnterior)) '02 - DESCR_ANT_ITEM
            sb.Append("|")
            sb.Append(Format(logAlteracao.DataLogAnterior, "ddMMyyyy")) '03 - DT_INI
            sb.Append("|")
            sb.Append(Format(logAlteracao.DataLog, "ddMMyyyy")) '04 - DT_FIM
            sb.Append("|")
            sb.Append("") '05 - COD_ANT_ITEM (OPCIONAL)
            sb.Append("|")
            sb.AppendLine()
            'Optei em gerar o bloco Auxiliar aqui, para ficar agrupado logo abaixo do bloco principal, para facilitar conferências
            sb.Append(If(gerarBlocoAuxiliar, GerarLinhasBloco205Auxiliar(logAlteracao), ""))
            ' One line for the main record, plus one when the auxiliary line is appended above.
            contadorLinhas += If(gerarBlocoAuxiliar, 2, 1)
            Return sb.ToString()
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' The auxiliary 0205 line leaves field 02 empty, puts the old value in field 05 and uses
    ''' DataLog as both start and end date. It touches no counter; its caller counts it.
    ''' </summary>
    Private Shared Function GerarLinhasBloco205Auxiliar(ByRef logAlteracao As ProdutoLog)

        Dim sb As New StringBuilder

        sb.Append("|")
        sb.Append("0205") '01 - REG
        sb.Append("|")
        sb.Append("") '02 - DESCR_ANT_ITEM
        sb.Append("|")
        sb.Append(Format(logAlteracao.DataLog, "ddMMyyyy")) '03 - DT_INI
        sb.Append("|")
        sb.Append(Format(logAlteracao.DataLog, "ddMMyyyy")) '04 - DT_FIM
        sb.Append("|")
        sb.Append(Trim(logAlteracao.ValorAnterior)) '05 - COD_ANT_ITEM (OPCIONAL)
        sb.Append("|")
        sb.AppendLine()

        Return sb.ToString()

    End Function

    ''' <summary>
    ''' The counter is raised by produtos.Count before the loop, one line per product, so an empty
    ''' list adds nothing and returns "".
    ''' </summary>
    Friend Shared Function GerarLinhasBloco210(ByRef produtos As List(Of ProdutoBloco210), ByRef contadorLinhas As Integer, Optional utilizarCodigoIdentificacao As Boolean = False)

        Dim sb As New StringBuilder
        contadorLinhas = contadorLinhas + produtos.Count

        For Each r In produtos

            sb.Append("|")
            sb.Append("0210")
            sb.Append("|")
            ' The component is named as its 0200 line names it: by CD_IDENTIFICACAO when the
            ' company codes its items that way.
            sb.Append(If(utilizarCodigoIdentificacao, r.CodigoIdentificacao, CStr(r.CodigoProduto)))
            sb.Append("|")
            ' Quantity is written with six decimals and the loss percentage with three.
            sb.Append(Format(CDbl(r.Quantidade), "F6"))
            sb.Append("|")
            sb.Append(Format(r.PorcentagemPerda, "F3"))
            sb.Append("|")
            sb.AppendLine()

        Next

        Return sb.ToString()

    End Function

    ''' <summary>
    ''' Builds the single H005 inventory header line. The inventory date is parsed from
    ''' txt_DtInventario with CDate, which throws if the text is not a date. This function does not
    ''' change any line counter.
    ''' </summary>
    Private Function GerarBlocoH005(totalInventarioH010 As Double, motivoInventario As String, Optional motivoSecundario As Integer = 1) As StringBuilder

        Dim sb As New StringBuilder

        sb.Append("|")
        sb.Append("H005")
        sb.Append("|")
        sb.Append(Format(CDate(txt_DtInventario.Text), "ddMMyyyy")) 'fdt_dt_inv
        sb.Append("|")
        sb.Append(Format(totalInventarioH010, "F2"))
        sb.Append("|")
        ' Reasons "01", "03" and "05" pass through unchanged. Any other value is replaced by "0"
        ' followed by motivoSecundario, so "02" with the default gives "01" and motivoSecundario 4
        ' gives "04".
        If motivoInventario = "01" OrElse motivoInventario = "03" OrElse motivoInventario = "05" Then
            sb.Append(motivoInventario)
        Else
            sb.Append($"0{motivoSecundario}")
        End If

        sb.Append("|")

        sb.AppendLine()

        Return sb

    End Function

    ''' <summary>
    ''' Writes one 0220 conversion line per product and raises the counter by the list count up
    ''' front. The conversion factor is written with six decimals.
    ''' </summary>
    Friend Shared Function GerarLinhasBloco220(ByRef produtos As List(Of ProdutoBloco220), ByRef contadorLinhas As Integer, Optional versaoLayout As String = "")

        Dim sb As New StringBuilder
        contadorLinhas = contadorLinhas + produtos.Count

        For Each r In produtos

            sb.Append("|")
            sb.Append("0220")
            sb.Append("|")
            sb.Append(Trim(Regex.Replace(r.UnidadeConversao, " +", " ")))
            sb.Append("|")
            sb.Append(Format(r.FatorConversao, "F6"))
            sb.Append("|")
            ' Layout 017 (2023) on adds the barcode of the converted unit.
            If versaoLayout >= "017" Then
                sb.Append(r.CodigoBarra)
                sb.Append("|")
            End If
            sb.AppendLine()

        Next

        Return sb.ToString()

    End Function

    ''' <summary>
    ''' Writes one 0175 line per participant change log. contadorLinhas is raised only for lines
    ''' actually written, so skipped IE logs are not counted.
    ''' </summary>
    Private Function GerarLinhasBloco175(ByRef logs As List(Of ParticipanteBloco175Log), ByRef contadorLinhas As Integer) As String

        Dim sb As New StringBuilder

        For Each log In logs
            'Evita gerar log de alteração de IE por campo desmarcado
            If log.NomeCampo = "txt_IE" AndAlso log.ValorAnterior = "ISENTO" Then Continue For
            sb.Append("|")
            sb.Append("0175")   'REG (1)
            sb.Append("|")
            sb.Append(Format(log.DataLog, "ddMMyyyy"))  'DT_ALT (2)
            sb.Append("|")
            ' An unlisted NomeCampo writes no field number, which leaves field 3 empty.
            Select Case log.NomeCampo
                Case "txt_Entidade" 'NOME (3)
                    sb.Append("03")
                Case "COD_PAIS"
                    sb.Append("04") 'NOP_PAIS (4)
                Case "txt_NrCNPJ"   'COD_PART (5)
                    ' The old CNPJ/CPF value loses its dots, hyphens and slashes before it is
                    ' written in field 4.
                    log.ValorAnterior = log.ValorAnterior.Replace(".", "").Replace("-", "").Replace("/", "")
                    ' ValorAtual is measured without its punctuation: above 11 digits writes "05"
                    ' (CNPJ) and shorter values write "06" (CPF).
                    sb.Append(If(Len(Replace(Replace(Replace(log.ValorAtual, ".", ""), "-", ""), "/", "")) > 11, "05", "06"))
                Case "txt_IE"
                    log.ValorAnterior = log.ValorAnterior.Replace(".", "").Replace("-", "").Replace("/", "")
                    sb.Append("07")
                Case "COD_MUN"  'COD_MUN (7)
                    sb.Append("08")
                Case "txt_Suframa"  'SUFRAMA (8)
                    sb.Append("09")
                Case "txt_Endereco" 'END (9)
                    sb.Append("10")
                Case "txt_Numero"   'NUM (10)
                    sb.Append("11")
                'COMPL (11)
                Case "txt_Complemento"
                    sb.Append("12")
                Case "txt_Bairro"   'BAIRRO (12)
                    sb.Append("13")
            End Select
            sb.Append("|")
            ' The old value is trimmed and cut to its first 100 characters. A blank value writes
            ' "SEM INFORMACAO ANTERIOR" instead.
            sb.Append(If(Trim(log.ValorAnterior) <> "", Trim(Mid(log.ValorAnterior, 1, 100)), "SEM INFORMACAO ANTERIOR"))
            sb.Append("|")
            sb.AppendLine()
            contadorLinhas += 1

        Next
        Return sb.ToString()

    End Function


End Class
