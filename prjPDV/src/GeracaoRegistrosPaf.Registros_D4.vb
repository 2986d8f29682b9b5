Imports Pririro
Imports System.ComponentModel
Imports System.IO
Imports System.Math
Imports Mivorio.Empresarial.BD.Pdv
Imports Mivorio.Empresarial.BD.Ecf
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.Ecf
Imports Mivorio.Empresarial.Entities.NFC
Imports Mivorio.Empresarial.Entities.PDV
Imports Mivorio.Empresarial.Entities.Util
Imports Mivorio.Empresarial.Mivorio
Imports Mivorio.Empresarial.Mivorio.EmtIMNOV
Imports Mivorio.Empresarial.Mivorio.EmtNTCOL
Imports Mivorio.Empresarial.Mivorio.EmtNTITE
Imports Mivorio.Empresarial.Mivorio.EmtNTOPR
Imports Mivorio.Empresarial.Mivorio.EmtFoPag
Imports Mivorio.Empresarial.Mivorio.EmtMOVIM
Imports Mivorio.Empresarial.Mivorio.EmtTalCC
Imports Mivorio.Empresarial.Mivorio.EmtMatri
Imports Mivorio.Empresarial.Mivorio.EmtIDEMP
Imports Mivorio.Empresarial.DBO.repositorios.Repositorios
Imports Mivorio.Empresarial.Entities.EmTabEst

Partial Public Class GeracaoRegistrosPaf

  ''' <summary>
  ''' Writes one fixed-width D4 line per row returned by the pre-sale item query, each ending in
  ''' CRLF. Field widths hold only while every value fits, because PadLeft and the format strings
  ''' never cut digits.
  ''' </summary>
  Private Sub Gerar_Registros_D4()
    'Gerar_Registros_D4

    'Descrição     : In[Registro D4
    '                Cupom das vendas ao consumidor.
    'Data da Criação: EM 26/07/2010
    'Parâmetros    : Nome---Tipo/Tamanho
    '***************************************************************************************************************

    Try
      frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Registros - D4."
      frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text

      ' Rows come back as Object, so every column is read by late binding. A renamed or missing
      ' column fails at run time, not at build time.
      For Each registroD4 In RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaRegistroPAFD4())
        'os if´s são uma condicional para saber quantas casas antes e depois do ponto tem na string,
        'e partir sobre esta condição usa-los no arredondamento a quantidade de casas do valor do item e no total á quantidade de casas da quantidade
        'ex: valor do seja R$184,20 vai arredondar para R$184,20 OK
        'quantidade do item vendido seja 3,450 vai arredondar para 3,450 OK
        Dim evidenciado As Boolean = _evidenciasECFs.Any(Function(x) x = _impressoraECF.Codigo) OrElse _evidenciasItensOrcamentoLOG.Any(Function(x) x = registroD4.CD_ORCAMENTO)

        ' Rounds to the decimal places stored on the row, which are written back in fields 15 and
        ' 16 so the reader can place the implied point. Parse uses the current culture.
        ' Decimal.Round rounds midpoints to even: 2,345 to 2 places gives 2,34.
        Dim VALORARRED As Decimal = Decimal.Round(Decimal.Parse(registroD4.VL_UNITARIO), Integer.Parse(registroD4.NR_CASAS_DECIMAL_VALOR))
        Dim QTDEARRED As Decimal = Decimal.Round(Decimal.Parse(registroD4.NR_QUANTIDADE), Integer.Parse(registroD4.NR_CASAS_DECIMAL_QTDE))

        _arquivoPAF.Write("D4")                                                                               'LINHA  01 3 N Tipo do registro - “D4”...
        ' Keeps the first 13 characters, left-aligned and space-padded.
        _arquivoPAF.Write(String.Format("{0,-13}", Mid(registroD4.CD_ORCAMENTO, 1, 13)))                      '       02 13 X Campo sem funcionalidade (preencher com espaço).
        ' Stripping the separators gives yyyyMMdd (8 digits); the next line gives HHmmss (6
        ' digits).
        _arquivoPAF.Write(Replace(Format(CType(registroD4.DT_LANCAMENTO, Date), "yyyy-MM-dd"), "-", ""))       '       03 8 N Data relativa ao último documento emitido.
        _arquivoPAF.Write(Replace(Format(CType(registroD4.HR_LANCAMENTO, Date), "HH:mm:ss"), ":", ""))         '       04 6 N Hora relativa ao último documento emitido.
        _arquivoPAF.Write(String.Format("{0,-14}", Mid(registroD4.CD_MATERIAL, 1, 14)))                       '       05 14 X Código do produto ou serviço.
        ' Flagged descriptions are filled to 100 characters with "?" instead of spaces. For
        ' example, "ARROZ" becomes ARROZ followed by 95 question marks.
        _arquivoPAF.Write(String.Format("{0,-100}", If(evidenciado, Mid(registroD4.DS_MATERIAL, 1, 100).PadRight(100, CType("?", Char)), Mid(registroD4.DS_MATERIAL, 1, 100))))         '       06 100 X Descrição do produto ou serviço.
        ' Removing the comma assumes a comma decimal separator. Quantity 3,450 with 3 places
        ' becomes "3450", then "0003450".
        _arquivoPAF.Write(QTDEARRED.ToString.Replace(",", "").PadLeft(7, CType("0", Char)))                   '       07 7 Q Quantidade do produto ou serviço.
        _arquivoPAF.Write(String.Format("{0,-3}", Mid(registroD4.DS_UNIDADE, 1, 3)))                          '       08 3 X Unidade de medida relativa ao produto.
        ' Price 184,20 with 2 places becomes "18420", then "00018420".
        _arquivoPAF.Write(VALORARRED.ToString.Replace(",", "").PadLeft(8, CType("0", Char)))                  '       09 8 V Preço unitário praticado.
        ' The mask gives 6 integer and 2 decimal digits: 12,5 becomes "000012,50", then
        ' "00001250".
        _arquivoPAF.Write(Replace(Format(CDbl(registroD4.VL_DESCONTO), "#000000.00"), ",", ""))               '       10 8 V Valor do desconto incidente sobre o produto.
        _arquivoPAF.Write(Replace(Format(CDbl(registroD4.VL_ACRESCIMO), "#000000.00"), ",", ""))              '       11 8 V Valor do acréscimo incidente sobre o produto.
        ' The net value adds the surcharge to the total and uses 14 digits. A total of 100 plus 5
        ' gives "00000000010500".
        _arquivoPAF.Write(Replace(Format((CDbl(registroD4.VL_TOTAL) + CDbl(registroD4.VL_ACRESCIMO)), "#000000000000.00"), ",", ""))              '       11 14 V Valor Líquido do produto. Esse valor já é calculado pelo ECF

        If Not (registroD4.X_SERVICO) Then                                                                 'Verifica se o item não é um serviço
          _arquivoPAF.Write(registroD4.NR_SITTRIBUTARIA_ECF)                                               '       12 1 X Situação Tributária ou “I” ou “F” ou “N” (ISSQN).
        ElseIf registroD4.X_SERVICO Then                                                                   'Verifica se o item e um serviço
          If registroD4.NR_SITTRIBUTARIA_ECF <> "F" And registroD4.NR_SITTRIBUTARIA_ECF <> "I" And registroD4.NR_SITTRIBUTARIA_ECF <> "N" Then
            _arquivoPAF.Write("S")
          Else
            _arquivoPAF.Write(registroD4.NR_SITTRIBUTARIA_ECF)
          End If
        End If

        ' Rate digits are the stored rate without its comma, so it must carry two decimals. "7,00"
        ' gives "0700", but "7,5" gives "0075". Rows that are neither "T" nor services get "0000".
        If registroD4.NR_SITTRIBUTARIA_ECF = "T" Then
          _arquivoPAF.Write(Format(CDbl(Replace(registroD4.AL_IMPOSTO, ",", "")), "0000"))           '       13 4 Q Alíquota de ICMS / ISSQN aplicada sobre a base de cálculo para o cálculo do imposto
        ElseIf registroD4.X_SERVICO Then                                                                         'Verifica se e um serviço
          _arquivoPAF.Write(Format(CDbl(Replace(registroD4.AL_IMPOSTO, ",", "")), "0000"))           '       13 4 Q Alíquota de ICMS / ISSQN aplicada sobre a base de cálculo para o cálculo do imposto
        Else
          _arquivoPAF.Write("0000")                                                                            '       13 4 Q Alíquota de ICMS / ISSQN aplicada sobre a base de cálculo para o cálculo do imposto
        End If

        ' Fields 14 to 17 take only the first character of each value.
        _arquivoPAF.Write(String.Format("{0,-1}", Mid(registroD4.DS_INDICADOR_CANCELAMENTO, 1, 1)))              '       14 1 X “N” – nova linha.
        _arquivoPAF.Write(String.Format("{0,-1}", Mid(registroD4.NR_CASAS_DECIMAL_QTDE, 1, 1)))                 '       15 1 N Quantidade de casas decimais da quantidade de produtos ou serviços.
        _arquivoPAF.Write(String.Format("{0,-1}", Mid(registroD4.NR_CASAS_DECIMAL_VALOR, 1, 1)))                '       16 1 N Quantidade de casas decimais do preço unitário
        _arquivoPAF.Write(String.Format("{0,-1}", Mid(registroD4.DS_TIPO_ALTERACAO, 1, 1)))                     '       17 1 X Esse campo deve acusar alteração ou exclusão de item vendido.
        _arquivoPAF.Write(vbCrLf)                                                                              'CARACTER DE QUEBRA DE LINHA
      Next

    Catch ex As Exception

      ' Closes the shared writer only on failure. Any later write to _arquivoPAF after this throws
      ' ObjectDisposedException. Lines already written, including a partial one, stay in the file.
      _arquivoPAF.Close()

      ' The message includes the method name so the log shows which record type failed.
      Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
      Throw

    End Try
  End Sub

  ''' <summary>
  ''' Same as Gerar_Registros_D4, except that the unit price is 14 digits wide. The discount,
  ''' surcharge and net value fields are not written, so every later field starts earlier in the
  ''' line.
  ''' </summary>
  Private Sub Gerar_Registros_D4_Versao_200()
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '1. Registro D4 - Itens do Cupom Fiscal ou documento Equivalente (Devem serem gravados os documentos modificados com os status: “T”, “C”, “D”, “R” e “A”).
    '    Campo 12 – Preencher neste campo com o código de enquadramento do MFD/LMFC para “Documento ou operações não-fiscais” informado na IE da aplicação, tipo ‘não-fiscal’, que não gera ECF-IF.
    '    Campo 13 – Sem funcionalidade (preencher com espaço).
    '    Campo 16 – Preenchido com “34” quando o registro D1 contiver doação de alimento em cumprimento a Lei Estadual 13.834/09 ou a 13.835/09.
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Gerar_Registros_D4_Versao_200

    'Descrição     : In[Registro D4
    '                Cupom das vendas ao consumidor.
    'Data da Criação: EM 26/07/2010
    'Parâmetros    : Nome---Tipo/Tamanho
    '***************************************************************************************************************

    Try
      frm_Principal.lbl_Produto.Text = "Aguarde... Gerando Registros - D4."
      frm_Principal.st_Status.Text = frm_Principal.lbl_Produto.Text

      For Each registroD4 In RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(RetornarSqlPesquisaRegistroPAFD4())
        'os if´s são uma condicional para saber quantas casas antes e depois do ponto tem na string,
        'e partir sobre esta condição usa-los no arredondamento a quantidade de casas do valor do item e no total á quantidade de casas da quantidade
        'ex: valor do seja R$184,20 vai arredondar para R$184,20 OK
        'quantidade do item vendido seja 3,450 vai arredondar para 3,450 OK
        Dim evidenciado As Boolean = _evidenciasECFs.Any(Function(x) x = _impressoraECF.Codigo) OrElse _evidenciasItensOrcamentoLOG.Any(Function(x) x = registroD4.CD_ORCAMENTO)

        ' Rounds midpoints to even, as in Gerar_Registros_D4. The place counts are echoed in
        ' fields 15 and 16.
        Dim VALORARRED As Decimal = Decimal.Round(Decimal.Parse(registroD4.VL_UNITARIO), Integer.Parse(registroD4.NR_CASAS_DECIMAL_VALOR))
        Dim QTDEARRED As Decimal = Decimal.Round(Decimal.Parse(registroD4.NR_QUANTIDADE), Integer.Parse(registroD4.NR_CASAS_DECIMAL_QTDE))

        _arquivoPAF.Write("D4")                                                                               'LINHA  01 3 N Tipo do registro - “D4”...
        _arquivoPAF.Write(String.Format("{0,-13}", Mid(registroD4.CD_ORCAMENTO, 1, 13)))                      '       02 13 X Campo sem funcionalidade (preencher com espaço).
        _arquivoPAF.Write(Replace(Format(CType(registroD4.DT_LANCAMENTO, Date), "yyyy-MM-dd"), "-", ""))       '       03 8 N Data relativa ao último documento emitido.
        _arquivoPAF.Write(Replace(Format(CType(registroD4.HR_LANCAMENTO, Date), "HH:mm:ss"), ":", ""))         '       04 6 N Hora relativa ao último documento emitido.
        _arquivoPAF.Write(String.Format("{0,-14}", Mid(registroD4.CD_MATERIAL, 1, 14)))                       '       05 14 X Código do produto ou serviço.
        ' Flagged descriptions are filled to 100 characters with "?".
        _arquivoPAF.Write(String.Format("{0,-100}", If(evidenciado, Mid(registroD4.DS_MATERIAL, 1, 100).PadRight(100, CType("?", Char)), Mid(registroD4.DS_MATERIAL, 1, 100))))         '       06 100 X Descrição do produto ou serviço.
        ' Assumes a comma decimal separator: 3,450 becomes "0003450".
        _arquivoPAF.Write(QTDEARRED.ToString.Replace(",", "").PadLeft(7, CType("0", Char)))                   '       07 7 Q Quantidade do produto ou serviço.
        _arquivoPAF.Write(String.Format("{0,-3}", Mid(registroD4.DS_UNIDADE, 1, 3)))                          '       08 3 X Unidade de medida relativa ao produto.
        ' Price 184,20 with 2 places becomes "00000000018420".
        _arquivoPAF.Write(VALORARRED.ToString.Replace(",", "").PadLeft(14, CType("0", Char)))                 '       09 14 V Preço unitário praticado.
        If Not (registroD4.X_SERVICO) Then                                                                 'Verifica se o item não é um serviço
          _arquivoPAF.Write(registroD4.NR_SITTRIBUTARIA_ECF)                                               '       12 1 X Situação Tributária ou “I” ou “F” ou “N” (ISSQN).
        ElseIf registroD4.X_SERVICO Then                                                                   'Verifica se o item e um serviço
          If registroD4.NR_SITTRIBUTARIA_ECF <> "F" And registroD4.NR_SITTRIBUTARIA_ECF <> "I" And registroD4.NR_SITTRIBUTARIA_ECF <> "N" Then
            _arquivoPAF.Write("S")
          Else
            _arquivoPAF.Write(registroD4.NR_SITTRIBUTARIA_ECF)
          End If
        End If

        If registroD4.NR_SITTRIBUTARIA_ECF = "T" Then
          ' The stored rate must carry two decimals: "7,00" gives "0700".
          _arquivoPAF.Write(Format(CDbl(Replace(registroD4.AL_IMPOSTO, ",", "")), "0000"))           '       13 4 Q Alíquota de ICMS / ISSQN aplicada sobre a base de cálculo para o cálculo do imposto
        ElseIf registroD4.X_SERVICO Then                                                                         'Verifica se e um serviço
          _arquivoPAF.Write(Format(CDbl(Replace(registroD4.AL_IMPOSTO, ",", "")), "0000"))           '       13 4 Q Alíquota de ICMS / ISSQN aplicada sobre a base de cálculo para o cálculo do imposto
        Else
          _arquivoPAF.Write("0000")                                                                            '       13 4 Q Alíquota de ICMS / ISSQN aplicada sobre a base de cálculo para o cálculo do imposto
        End If

        _arquivoPAF.Write(String.Format("{0,-1}", Mid(registroD4.DS_INDICADOR_CANCELAMENTO, 1, 1)))              '       14 1 X “N” – nova linha.
        _arquivoPAF.Write(String.Format("{0,-1}", Mid(registroD4.NR_CASAS_DECIMAL_QTDE, 1, 1)))                 '       15 1 N Quantidade de casas decimais da quantidade de produtos ou serviços.
        _arquivoPAF.Write(String.Format("{0,-1}", Mid(registroD4.NR_CASAS_DECIMAL_VALOR, 1, 1)))                '       16 1 N Quantidade de casas decimais do preço unitário
        _arquivoPAF.Write(String.Format("{0,-1}", Mid(registroD4.DS_TIPO_ALTERACAO, 1, 1)))                     '       17 1 X Esse campo deve acusar alteração ou exclusão de item vendido.
        _arquivoPAF.Write(vbCrLf)                                                                              'CARACTER DE QUEBRA DE LINHA
      Next

    Catch ex As Exception

      ' Closes the shared writer only on failure, so any later write to _arquivoPAF throws.
      _arquivoPAF.Close()

      Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, "", Nothing)
      Throw

    End Try

  End Sub


End Class
