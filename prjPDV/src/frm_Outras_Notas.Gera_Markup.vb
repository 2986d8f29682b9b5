' Recomputes a product's sale price and minimum sale price from one item of a note when the note's
' CME enables markup. It writes both prices to the material with a history row, and can push the
' new price into the branch's price tables. Gera_Markup reads the branch markup configuration,
' picks a cost by the configured calculation mode, and gathers tax rates plus fixed-expense and
' profit percentages. It then prices either through a configured SQL rule evaluated against the
' note item, or through a divisor formula that grosses the cost up by the summed percentages, with
' Arredonda_Valor applying the configured decimals. Progress goes to frm_Principal's status bar,
' and any exception cancels the transaction before Trata_Erros reports it.
Imports ADODB

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Codigo_Entrada and Codigo_Item locate the note item (CD_NOTA/CD_ITEM), Codigo_Produto is the
    ''' material whose prices change, and Codigo_Cme holds the flag that decides whether anything
    ''' runs. Numero_Documento and Entidade only go into the history row and txt_DescCampo. Nothing
    ''' is returned: results are written with direct Execute calls on ConexaoBd.CnBanco, and the
    ''' branch comes from ed_Filial and the entity's state from txt_Entidade, both read from the
    ''' form.
    ''' </summary>
    Private Sub Gera_Markup(ByVal Codigo_Entrada As Long,
                            ByVal Codigo_Item As Long,
                            ByVal Codigo_Produto As Long,
                            ByVal Codigo_Cme As Long,
                            ByVal Numero_Documento As String,
                            ByVal Entidade As String)

        Try

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Utiliza Cálculo Markup."
            ' DoEvents lets the status text repaint before each blocking database call; the same
            ' pattern follows every status message below.
            Application.DoEvents()

            ' The CME flag is used as a Boolean; when it is false nothing is computed or written
            ' and only the status is reset to "Pronto." at the end.
            If Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "X_CALC_PRECO_VENDA_MARKUP", "TBL_CME", "CD_CME = " & Codigo_Cme, "", "", False) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configuração Markup."
                Application.DoEvents()

                ' Without a configuration row for the current company and the branch in ed_Filial,
                ' there is no rule, rounding or fixed-expense percentage to use, so the user is
                ' told where to configure it and the method stops before any write.
                If Funcoes.Busca_Count("TBL_EMPRESAS_FILIAIS_CONFIGURACOES_MARKUP", "(CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & CLng(ed_Filial.Text) & ")") <= 0 Then

                    MsgBox("A Filial Atual não possui Configuração para Calculo do Markup." & vbCrLf & _
                            "Entre no Menu Abaixo para Configurar:" & vbCrLf & _
                            "[Gerenciador Empresa / Configuração Markup].", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    ' Reset here because Exit Sub skips the final status reset.
                    frm_Principal.st_Status.Text = "Pronto."
                    Exit Sub

                End If

                ' The defaults matter: every amount starts at 0, Aliquota_ICMS at True,
                ' Forma_Calculo at "0" and both rules blank, so NULL configuration columns lead to
                ' ICMS included, the note's operation cost as base and the divisor formula instead
                ' of a rule.
                Dim Valor_Custo_Medio As Double = 0
                Dim Valor_Custo_Operacao As Double = 0
                Dim Valor_Calculo_Aliquota_PIS As Double = 0
                Dim Valor_Calculo_Aliquota_COFINS As Double = 0
                Dim Valor_Aliquota_ICMS As Double = 0
                Dim Valor_Custo_Operacao_Total As Double = 0
                Dim Valor_Percentual_Aliquota_ICMS_Reducao As Double = 0
                Dim Valor_Percentual_Despesa_Fixa As Double = 0
                Dim Valor_Venda As Double = 0
                Dim Valor_Percentual_Lucro_Estimado As Double = 0
                Dim Valor_Percentual_Lucro_Minimo_Estimado As Double = 0
                Dim Valor_Calculo_Sobre_Valor_Unitario As Double = 0
                Dim Valor_Calculo_Sobre_Valor_Unitario_Markup As Double = 0
                Dim Valor_Calculo_Sobre_Valor_Venda As Double = 0
                Dim Valor_Produto As Double = 0
                Dim Valor_Calculo_Sobre_Valor_Venda_Minimo As Double = 0
                Dim Descricao_Produto As String = ""
                Dim Unidade_Produto As String = ""
                Dim Produto_Markup As String
                Dim Editado As Boolean = False
                Dim Edicao_Preco_Venda As Boolean = False
                Dim Atualiza_Tabela_Preco_Edita_Preco_Custo As Boolean = False
                Dim Aliquota_ICMS As Boolean = True
                Dim Forma_Calculo As String = "0"
                Dim Regra_Markup As String = ""
                Dim Regra_Markup_Minimo As String = ""
                Dim Casas_Decimais_Markup As String = String.Empty
                ' The entity's UF is looked up from txt_Entidade, not from the Entidade parameter;
                ' CLng throws when the box is not numeric, and that lands in the Catch at the end.
                Dim Estado = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "DS_UF", "SEL_ENTIDADES", "(CD_ENTIDADE = " & CLng(txt_Entidade.Text) & ")", "", "", False)

                Dim Rst_Config_Markup As New ADODB.Recordset
                Dim Comando1 As String = ""

                ' Every recordset in this method uses a client-side cursor so that RecordCount
                ' holds the real row count that the .RecordCount > 0 checks depend on.
                Rst_Config_Markup.ActiveConnection = ConexaoBd.CnBanco
                Rst_Config_Markup.CursorLocation = CursorLocationEnum.adUseClient

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Configurações Markup."
                Application.DoEvents()

                With Rst_Config_Markup

                    ' State is nonzero while the recordset is open, so it is closed before being
                    ' reopened.
                    If .State Then .Close()

                    Comando1 = "SELECT CD_ID, " & _
                               " X_ATUALIZA_CUSTO_PARA_CUSTO_OPERACAO," & _
                               " X_ATUALIZA_TABELA_PRECO," & _
                               " X_CUSTO_ATUALIZA_TABELA_PRECO," & _
                               " X_ICMS," & _
                               " NR_FORMA_CALCULO," & _
                               " DS_REGRA_MARKUP," & _
                               " DS_REGRA_MARKUP_MINIMO," & _
                               " NR_ARREDONDAMENTO_MARKUP" & _
                               " FROM DBO.TBL_EMPRESAS_FILIAIS_CONFIGURACOES_MARKUP WHERE (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ")"
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Config_Markup, Comando1)
                    Comando1 = String.Empty

                    If .RecordCount > 0 Then

                        ' Each column is copied only when not NULL, otherwise the default above
                        ' stays. The variables do not follow the column names:
                        ' X_ATUALIZA_CUSTO_PARA_CUSTO_OPERACAO goes to Edicao_Preco_Venda (write
                        ' VL_CUSTO to price tables), X_ATUALIZA_TABELA_PRECO to
                        ' Atualiza_Tabela_Preco_Edita_Preco_Custo (offer the price-table update)
                        ' and X_CUSTO_ATUALIZA_TABELA_PRECO to Editado (keep the computed cost in
                        ' the table loop).
                        If Not IsDBNull(.Fields("X_ATUALIZA_CUSTO_PARA_CUSTO_OPERACAO").Value) Then Edicao_Preco_Venda = .Fields("X_ATUALIZA_CUSTO_PARA_CUSTO_OPERACAO").Value

                        If Not IsDBNull(.Fields("X_ATUALIZA_TABELA_PRECO").Value) Then Atualiza_Tabela_Preco_Edita_Preco_Custo = .Fields("X_ATUALIZA_TABELA_PRECO").Value
                        If Not IsDBNull(.Fields("X_CUSTO_ATUALIZA_TABELA_PRECO").Value) Then Editado = .Fields("X_CUSTO_ATUALIZA_TABELA_PRECO").Value

                        If Not IsDBNull(.Fields("X_ICMS").Value) Then Aliquota_ICMS = .Fields("X_ICMS").Value

                        If Not IsDBNull(.Fields("NR_FORMA_CALCULO").Value) Then Forma_Calculo = .Fields("NR_FORMA_CALCULO").Value
                        If Not IsDBNull(.Fields("DS_REGRA_MARKUP").Value) Then Regra_Markup = .Fields("DS_REGRA_MARKUP").Value
                        If Not IsDBNull(.Fields("DS_REGRA_MARKUP_MINIMO").Value) Then Regra_Markup_Minimo = .Fields("DS_REGRA_MARKUP_MINIMO").Value
                        If Not IsDBNull(.Fields("NR_ARREDONDAMENTO_MARKUP").Value) Then Casas_Decimais_Markup = .Fields("NR_ARREDONDAMENTO_MARKUP").Value
                        ' Receives the configuration's CD_ID, the entity's UF and both rule
                        ' strings; it is reached only when the configuration row exists.
                        Funcoes.Get_Regra_Markup_UF(.Fields("CD_ID").Value,
                                                    Estado,
                                                    Regra_Markup_Minimo,
                                                    Regra_Markup)

                    End If

                    ' Released here; the configuration recordset is not used again.
                    .Close()
                    Rst_Config_Markup = Nothing

                End With

                ' Forma_Calculo is a String compared with numeric cases, so VB converts it: "0",
                ' "1" and "2" pick the modes, any other number falls to Case Else, which behaves
                ' like mode 0, and non-numeric text throws into the Catch.
                Select Case Forma_Calculo

                    Case 0 '"Utilizar Custo Operação da Nota Fiscal"

                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Custo Operação do Produto."
                        Application.DoEvents()
                        ' Whatever its name, Valor_Custo_Medio is the base cost for every formula
                        ' below; in mode 0 it is the note item's operation cost.
                        Valor_Custo_Medio = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_CUSTO_OPERACAO", "TBL_NOTAS_EMITIDAS_ITENS", "(CD_NOTA = " & Codigo_Entrada & ") AND (CD_ITEM = " & Codigo_Item & ")", "", "", False)

                    Case 1 '"Utilizar Custo Médio do Estoque"

                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Custo Médio do Produto."
                        Application.DoEvents()
                        ' Mode 1 reads VL_CUSTO_MEDIO from the kardex cost row whose CD_LANCAMENTO
                        ' is this note and CD_MATERIAL this product, limited to CD_ORIGEM = 1.
                        Dim Custo_Medio As String = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_CUSTO_MEDIO", "TBL_MATERIAIS_KARDEX_CUSTO", "(CD_LANCAMENTO = " & Codigo_Entrada & ") AND (CD_MATERIAL = " & Codigo_Produto & ") AND (CD_ORIGEM = 1)", "", "", False)
                        ' Reading into a String first lets a missing or non-numeric result become
                        ' 0 instead of failing the conversion to Double.
                        If Not IsNumeric(Custo_Medio) Then Custo_Medio = 0
                        Valor_Custo_Medio = Custo_Medio
                        ' A zero cost only warns; the calculation goes on, so the divisor formula
                        ' then yields a price of 0.
                        If Custo_Medio <= 0 Then MsgBox("ATENÇÃO!!!" & vbCrLf & vbCrLf & _
                                                        "Valor do Custo para Cálculo do Markup Igual a 0 [Zero]!", _
                                                          MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    Case 2 '"Utilizar Valor da Compra"

                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Valor Unitário de Compra do Produto."
                        Application.DoEvents()
                        ' Mode 2 prices from the item's unit purchase price on the note rather
                        ' than from a cost figure.
                        Valor_Custo_Medio = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_UNITARIO", "TBL_NOTAS_EMITIDAS_ITENS", "(CD_NOTA = " & Codigo_Entrada & ") AND (CD_ITEM = " & Codigo_Item & ")", "", "", False)

                    Case Else

                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Custo Operação do Produto."
                        Application.DoEvents()
                        Valor_Custo_Medio = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_CUSTO_OPERACAO", "TBL_NOTAS_EMITIDAS_ITENS", "(CD_NOTA = " & Codigo_Entrada & ") AND (CD_ITEM = " & Codigo_Item & ")", "", "", False)

                End Select

                frm_Principal.st_Status.Text = "Aguarde... Carregando Custo Operação do Item."
                Application.DoEvents()
                ' Fetched whatever the mode; Valor_Custo_Operacao feeds only the VL_CUSTO update
                ' in the price-table loop, not the price formulas.
                Valor_Custo_Operacao = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_CUSTO_OPERACAO", "TBL_NOTAS_EMITIDAS_ITENS", "(CD_NOTA = " & Codigo_Entrada & ") AND (CD_ITEM = " & Codigo_Item & ")", "", "", False)

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados Item " & Codigo_Item & " Markup."
                Application.DoEvents()

                Dim Rst_Curva_ABC As New ADODB.Recordset
                Dim Indice_Curva_Abc As String = "0"

                With Rst_Curva_ABC

                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' One row for the note item supplies the unit price (stored as the last
                    ' purchase value in the history), description, unit (NULL becomes 'UN'), PIS
                    ' and COFINS rates and NR_INDICE, the last field of txt_DescCampo. With no row
                    ' these keep their initial values.
                    Comando1 = "SELECT VL_UNITARIO, DS_MATERIAL, AL_PIS, AL_COFINS, ISNULL(DS_UNIDADE, 'UN') AS DS_UNIDADE, NR_INDICE FROM DBO.SEL_NOTAS_EMITIDAS_ITENS WHERE (CD_NOTA = " & Codigo_Entrada & ") AND (CD_ITEM = " & Codigo_Item & ")"
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Curva_ABC, Comando1)
                    Comando1 = String.Empty

                    If .RecordCount > 0 Then

                        Valor_Calculo_Sobre_Valor_Unitario = .Fields("VL_UNITARIO").Value
                        Descricao_Produto = .Fields("DS_MATERIAL").Value
                        Unidade_Produto = .Fields("DS_UNIDADE").Value
                        Valor_Calculo_Aliquota_PIS = .Fields("AL_PIS").Value
                        Valor_Calculo_Aliquota_COFINS = .Fields("AL_COFINS").Value
                        Indice_Curva_Abc = .Fields("NR_INDICE").Value

                    End If

                    .Close()
                    Rst_Curva_ABC = Nothing
                End With

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Aliquota ICMS Dentro UF do Produto."
                Application.DoEvents()
                ' Rates here are percentages, like PIS, COFINS and the expense and profit figures
                ' they are summed with later.
                Valor_Aliquota_ICMS = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "AL_ICMS_DENTRO_UF", "TBL_MATERIAIS", "(CD_MATERIAL = " & Codigo_Produto & ")", "", "", False)

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando % Redução ICMS do Produto."
                Application.DoEvents()
                ' Same String-and-IsNumeric guard as the kardex cost, so a missing reduction
                ' becomes 0 and leaves the rate untouched.
                Dim Percentual_Reducao_ICMS As String = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "NR_PERCENTUAL_RED_ICMS", "TBL_MATERIAIS", "(CD_MATERIAL = " & Codigo_Produto & ")", "", "", False)
                If Not IsNumeric(Percentual_Reducao_ICMS) Then Percentual_Reducao_ICMS = 0
                ' The reduction is a percentage of the rate, not points off it: 18% with a 50%
                ' reduction gives 18 - 18 × 0.5 = 9%.
                If Valor_Aliquota_ICMS > 0 And Percentual_Reducao_ICMS > 0 Then Valor_Aliquota_ICMS = Valor_Aliquota_ICMS - (Valor_Aliquota_ICMS * (Percentual_Reducao_ICMS / 100))

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Valor de Venda do Produto."
                Application.DoEvents()
                ' This is the price before any change: it decides which UPDATE runs below and is
                ' stored as VL_ANTERIOR in the history.
                Valor_Produto = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "VL_VENDA", "TBL_MATERIAIS", "(CD_MATERIAL = " & Codigo_Produto & ")", "", "", False)

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Percentual de Despesas Fixas Markup."
                Application.DoEvents()

                ' Like the other branch lookups after the first query, this one is keyed by
                ' ed_Filial.
                Valor_Percentual_Despesa_Fixa = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "NR_PR_DESPESAS_FIXAS", "TBL_EMPRESAS_FILIAIS_CONFIGURACOES_MARKUP", "(CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & CLng(ed_Filial.Text) & ")", "", "", False)

                ' Applied after the reduction, so turning ICMS off in the configuration removes it
                ' from every sum below, reduced or not.
                If Not Aliquota_ICMS Then Valor_Aliquota_ICMS = 0

                frm_Principal.st_Status.Text = "Aguarde... Buscando Lucro Estimado Material."
                Application.DoEvents()

                Dim Rst_Lucro_Estimado As New ADODB.Recordset

                With Rst_Lucro_Estimado

                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' Profit comes from the material first, then its subgroup, then the branch;
                    ' the minimum is always taken from the same level as the estimated profit,
                    ' even when the minimum there is zero.
                    Comando1 = "SELECT NR_LUCRO_ESTIMADO, NR_LUCRO_MINIMO_ESTIMADO, NR_LUCRO_ESTIMADO_SUBGRUPO, NR_LUCRO_MINIMO_ESTIMADO_SUBGRUPO FROM DBO.SEL_MATERIAIS WHERE (CD_MATERIAL = " & Codigo_Produto & ")"
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Lucro_Estimado, Comando1)
                    Comando1 = String.Empty

                    If .RecordCount > 0 Then

                        ' A material-level profit wins only when strictly positive; zero or
                        ' negative falls through to the subgroup.
                        If .Fields("NR_LUCRO_ESTIMADO").Value > 0 Then

                            Valor_Percentual_Lucro_Estimado = .Fields("NR_LUCRO_ESTIMADO").Value
                            Valor_Percentual_Lucro_Minimo_Estimado = .Fields("NR_LUCRO_MINIMO_ESTIMADO").Value

                        ElseIf .Fields("NR_LUCRO_ESTIMADO_SUBGRUPO").Value > 0 Then

                            Valor_Percentual_Lucro_Estimado = .Fields("NR_LUCRO_ESTIMADO_SUBGRUPO").Value
                            Valor_Percentual_Lucro_Minimo_Estimado = .Fields("NR_LUCRO_MINIMO_ESTIMADO_SUBGRUPO").Value

                        Else

                            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Lucro Estimado Markup."
                            Application.DoEvents()
                            ' Neither the material nor its subgroup has a positive estimated
                            ' profit, so both percentages come from the branch configuration.
                            Valor_Percentual_Lucro_Estimado = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "NR_LUCRO_ESTIMADO", "TBL_EMPRESAS_FILIAIS_CONFIGURACOES_MARKUP", "(CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & CLng(ed_Filial.Text) & ")", "", "", False)

                            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Lucro Mínimo Estimado Markup."
                            Application.DoEvents()
                            Valor_Percentual_Lucro_Minimo_Estimado = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "NR_LUCRO_MINIMO_ESTIMADO", "TBL_EMPRESAS_FILIAIS_CONFIGURACOES_MARKUP", "(CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & CLng(ed_Filial.Text) & ")", "", "", False)

                        End If

                    Else

                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Lucro Estimado Markup."
                        Application.DoEvents()
                        ' No SEL_MATERIAIS row for the product: the same branch fallback as above.
                        Valor_Percentual_Lucro_Estimado = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "NR_LUCRO_ESTIMADO", "TBL_EMPRESAS_FILIAIS_CONFIGURACOES_MARKUP", "(CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & CLng(ed_Filial.Text) & ")", "", "", False)

                        frm_Principal.st_Status.Text = "Aguarde... Pesquisando Lucro Mínimo Estimado Markup."
                        Application.DoEvents()
                        Valor_Percentual_Lucro_Minimo_Estimado = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "NR_LUCRO_MINIMO_ESTIMADO", "TBL_EMPRESAS_FILIAIS_CONFIGURACOES_MARKUP", "(CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & CLng(ed_Filial.Text) & ")", "", "", False)

                    End If

                    .Close()
                    Rst_Lucro_Estimado = Nothing
                End With

                ' Created outside the rule branch because the price-table loop reuses it to
                ' evaluate the rule per row; it is closed at the end or when the user answers No.
                Dim Rst_Valores_Markup As New ADODB.Recordset
                Rst_Valores_Markup.ActiveConnection = ConexaoBd.CnBanco
                Rst_Valores_Markup.CursorLocation = CursorLocationEnum.adUseClient

                ' A non-blank rule is a SQL expression evaluated by the database; a blank one
                ' sends the calculation to the divisor formula.
                If Not Trim(Regra_Markup) = "" Then

                    ' Placeholders are substituted as text: @VL_OUTRAS_DESPESAS becomes 0 and
                    ' @VL_CUSTO_MEDIO the chosen cost, and the trailing 1 is the start position,
                    ' so every occurrence is replaced. Concatenating a Double follows the current
                    ' culture, so 12.5 can arrive as "12,5"; the outer Replace turns every comma
                    ' in the rule into a dot so SQL Server reads a decimal. Example:
                    ' "@VL_CUSTO_MEDIO * 1.8" with cost 12.5 becomes "12.5 * 1.8".
                    Regra_Markup = Replace(Replace(Regra_Markup, "@VL_OUTRAS_DESPESAS", 0, 1), ",", ".")
                    Regra_Markup = Replace(Replace(Regra_Markup, "@VL_CUSTO_MEDIO", Valor_Custo_Medio, 1), ",", ".")
                    If Not Trim(Regra_Markup_Minimo) = "" Then
                        ' The minimum rule gets the same substitutions; a blank one becomes "0" so
                        ' the SELECT below stays valid and the fallback minimum is used.
                        Regra_Markup_Minimo = Replace(Replace(Regra_Markup_Minimo, "@VL_CUSTO_MEDIO", Valor_Custo_Medio, 1), ",", ".")
                        Regra_Markup_Minimo = Replace(Replace(Regra_Markup_Minimo, "@VL_OUTRAS_DESPESAS", 0, 1), ",", ".")
                    Else
                        Regra_Markup_Minimo = "0"
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Calculando Regra Markup."
                    Application.DoEvents()

                    With Rst_Valores_Markup

                        If .State Then .Close()

                        ' The remaining @ signs are stripped, so any other name left in the rule
                        ' must be a column of SEL_NOTAS_EMITIDAS_ITENS_MARKUP for this item. With
                        ' the example above the query selects 12.5 * 1.8 AS VL_REGRA, returning
                        ' 22.5.
                        Comando1 = "SELECT " & Replace(Regra_Markup, "@", "") & " AS VL_REGRA, " & Replace(Regra_Markup_Minimo, "@", "") & " AS VL_REGRA_MINIMO, VL_MINIMO_VENDA, VL_VENDA FROM DBO.SEL_NOTAS_EMITIDAS_ITENS_MARKUP WHERE (CD_NOTA = " & Codigo_Entrada & ") AND (CD_ITEM = " & Codigo_Item & ")"
                        Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Valores_Markup, Comando1)
                        Comando1 = String.Empty

                        If .RecordCount > 0 Then

                            Valor_Calculo_Sobre_Valor_Venda = .Fields("VL_REGRA").Value

                            ' Only a positive minimum-rule result is taken; zero or negative
                            ' triggers the fallback computed from the minimum profit.
                            If .Fields("VL_REGRA_MINIMO").Value > 0 Then

                                Valor_Calculo_Sobre_Valor_Venda_Minimo = .Fields("VL_REGRA_MINIMO").Value

                            Else

                                'Efetua a Checagem se o Valor Informado é Numérico
                                If Not IsNumeric(Valor_Percentual_Lucro_Minimo_Estimado) Then
                                    Valor_Percentual_Lucro_Minimo_Estimado = "0"
                                End If

                                'Se o Valor for Maior que 0, Calcula o Valor Mínimo de Venda
                                If Valor_Percentual_Lucro_Minimo_Estimado > 0 Then
                                    ' The fallback minimum uses the divisor pricing over cost,
                                    ' with the minimum profit in place of the estimated profit.
                                    Valor_Percentual_Aliquota_ICMS_Reducao = Valor_Aliquota_ICMS + Valor_Calculo_Aliquota_PIS + Valor_Calculo_Aliquota_COFINS + Valor_Percentual_Despesa_Fixa + Valor_Percentual_Lucro_Minimo_Estimado
                                    ' Example: cost 100 with ICMS 18, PIS 1.65, COFINS 7.6, fixed
                                    ' 10 and minimum profit 10 sums to 47.25, so the divisor is
                                    ' 0.5275 and the minimum is 100 / 0.5275 ≈ 189.573. With a
                                    ' minimum profit of 0 the If skips this and the minimum stays
                                    ' 0.
                                    Valor_Custo_Operacao_Total = (100 - Valor_Percentual_Aliquota_ICMS_Reducao) / 100
                                    Valor_Calculo_Sobre_Valor_Venda_Minimo = Valor_Custo_Medio / Valor_Custo_Operacao_Total
                                End If

                            End If

                        Else

                            ' With no view row the price is 0 and the minimum stays 0 as well.
                            Valor_Calculo_Sobre_Valor_Venda = "0"

                        End If

                        ' Rounding happens after the fallback minimum is derived.
                        Valor_Calculo_Sobre_Valor_Venda = Arredonda_Valor(Valor_Calculo_Sobre_Valor_Venda, Casas_Decimais_Markup)
                        ' With NR_ARREDONDAMENTO_MARKUP = 1, 189.573 becomes 189.6; with two
                        ' decimals it becomes 189.57.
                        Valor_Calculo_Sobre_Valor_Venda_Minimo = Arredonda_Valor(Valor_Calculo_Sobre_Valor_Venda_Minimo, Casas_Decimais_Markup)

                        ' Summary text: one label and value per line, tab-separated and ended by
                        ' vbCr; in the rule branch it lists only the product, its current price
                        ' and the markup price.
                        Produto_Markup = ""
                        Produto_Markup = Produto_Markup & "Produto:                     " & vbTab & vbTab & vbTab & Codigo_Produto & "-" & Descricao_Produto & vbCr
                        Produto_Markup = Produto_Markup & "Valor de Venda Produto       " & vbTab & vbTab & vbTab & Format(Valor_Produto, "STANDARD") & vbCr
                        Produto_Markup = Produto_Markup & "Valor de Cálculo Markup      " & vbTab & vbTab & vbTab & Format(Valor_Calculo_Sobre_Valor_Venda, "STANDARD") & vbCr

                    End With

                Else

                    ' Divisor pricing treats taxes, fixed expenses and profit as percentages of
                    ' the sale price, so price = cost / ((100 - sum) / 100). Cost 100 with ICMS
                    ' 18, PIS 1.65, COFINS 7.6, fixed 10 and profit 20 sums to 57.25, giving a
                    ' divisor of 0.4275 and a price ≈ 233.918. A sum of 100 or more leaves a zero
                    ' or negative divisor.
                    Valor_Percentual_Aliquota_ICMS_Reducao = Valor_Aliquota_ICMS + Valor_Calculo_Aliquota_PIS + Valor_Calculo_Aliquota_COFINS + Valor_Percentual_Despesa_Fixa + Valor_Percentual_Lucro_Estimado
                    Valor_Custo_Operacao_Total = 100 - Valor_Percentual_Aliquota_ICMS_Reducao
                    Valor_Custo_Operacao_Total = Valor_Custo_Operacao_Total / 100
                    Valor_Calculo_Sobre_Valor_Venda = Valor_Custo_Medio / Valor_Custo_Operacao_Total

                    ' Same formula with the minimum profit; swapping profit 20 for a minimum of 10
                    ' in the example above gives ≈ 189.573.
                    Valor_Percentual_Aliquota_ICMS_Reducao = Valor_Aliquota_ICMS + Valor_Calculo_Aliquota_PIS + Valor_Calculo_Aliquota_COFINS + Valor_Percentual_Despesa_Fixa + Valor_Percentual_Lucro_Minimo_Estimado
                    Valor_Custo_Operacao_Total = 100 - Valor_Percentual_Aliquota_ICMS_Reducao
                    Valor_Custo_Operacao_Total = Valor_Custo_Operacao_Total / 100
                    Valor_Calculo_Sobre_Valor_Venda_Minimo = Valor_Custo_Medio / Valor_Custo_Operacao_Total

                    ' With two decimals 233.918 becomes 233.92; midpoints round away from zero.
                    Valor_Calculo_Sobre_Valor_Venda = Arredonda_Valor(Valor_Calculo_Sobre_Valor_Venda, Casas_Decimais_Markup)
                    Valor_Calculo_Sobre_Valor_Venda_Minimo = Arredonda_Valor(Valor_Calculo_Sobre_Valor_Venda_Minimo, Casas_Decimais_Markup)

                    ' Here the summary also lists the rates, cost, fixed-expense and profit
                    ' percentages that entered the formula.
                    Produto_Markup = ""
                    Produto_Markup = Produto_Markup & "Produto:                     " & vbTab & vbTab & vbTab & Codigo_Produto & "-" & Descricao_Produto & vbCr
                    Produto_Markup = Produto_Markup & "Aliquota ICMS Produto Venda  " & vbTab & vbTab & vbTab & Format(Valor_Aliquota_ICMS, "STANDARD") & vbCr
                    Produto_Markup = Produto_Markup & "Aliquota PIS / Cofins        " & vbTab & vbTab & vbTab & Format(Valor_Calculo_Aliquota_PIS + Valor_Calculo_Aliquota_COFINS, "STANDARD") & vbCr
                    Produto_Markup = Produto_Markup & "Valor de Venda Produto       " & vbTab & vbTab & vbTab & Format(Valor_Produto, "STANDARD") & vbCr
                    Produto_Markup = Produto_Markup & "Valor Custo Médio            " & vbTab & vbTab & vbTab & Format(Valor_Custo_Medio, "STANDARD") & vbCr
                    Produto_Markup = Produto_Markup & "% Despesas Fixas             " & vbTab & vbTab & vbTab & Format(Valor_Percentual_Despesa_Fixa, "STANDARD") & vbCr
                    Produto_Markup = Produto_Markup & "% Lucro Estimado             " & vbTab & vbTab & vbTab & Format(Valor_Percentual_Lucro_Estimado, "STANDARD") & vbCr
                    Produto_Markup = Produto_Markup & "Valor de Cálculo Markup      " & vbTab & vbTab & vbTab & Format(Valor_Calculo_Sobre_Valor_Venda, "STANDARD") & vbCr
                    Produto_Markup = Produto_Markup & "Valor de Cálculo Mínimo      " & vbTab & vbTab & vbTab & Format(Valor_Calculo_Sobre_Valor_Venda_Minimo, "STANDARD") & vbCr

                End If

                ' Packs 15 semicolon-separated fields: current price, markup price, minimum, unit
                ' purchase price, profit %, fixed %, cost, ICMS, PIS plus COFINS, document, entity
                ' (first 100 characters), product code and description, unit, the substituted rule
                ' and NR_INDICE. Order matters, because the prices are read back below by index 1
                ' and 2.
                txt_DescCampo = Valor_Produto & ";" &
                                Valor_Calculo_Sobre_Valor_Venda & ";" &
                                Valor_Calculo_Sobre_Valor_Venda_Minimo & ";" &
                                Valor_Calculo_Sobre_Valor_Unitario & ";" &
                                Valor_Percentual_Lucro_Estimado & ";" &
                                Valor_Percentual_Despesa_Fixa & ";" &
                                Valor_Custo_Medio & ";" &
                                Valor_Aliquota_ICMS & ";" &
                                Valor_Calculo_Aliquota_PIS + Valor_Calculo_Aliquota_COFINS & ";" &
                                Numero_Documento & ";" &
                                Mid(Entidade, 1, 100) & ";" &
                                Codigo_Produto & " - " & Descricao_Produto & ";" &
                                Unidade_Produto & ";" &
                                Regra_Markup & ";" &
                                Indice_Curva_Abc

                Loading_Fim()

                ' Both prices are read back from the split text; they sit before the free-text
                ' fields (document, entity, description), so a semicolon in those cannot shift
                ' indices 1 and 2.
                Dim Um_Array_Markup() As String = Split(txt_DescCampo, ";")

                Valor_Calculo_Sobre_Valor_Venda = Um_Array_Markup(1)
                Valor_Calculo_Sobre_Valor_Venda_Minimo = Um_Array_Markup(2)

                ' The new price and minimum always replace VL_VENDA and VL_MINIMO_VENDA; only when
                ' the new price rises above the current one is DT_ATUALIZACAO also set to the
                ' server time.
                If Valor_Calculo_Sobre_Valor_Venda > Valor_Produto Then

                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_MATERIAIS SET VL_MINIMO_VENDA = " & Replace(Valor_Calculo_Sobre_Valor_Venda_Minimo, ",", ".") & ", VL_VENDA = " & Replace(Valor_Calculo_Sobre_Valor_Venda, ",", ".") & ", DT_ATUALIZACAO = GETDATE() WHERE CD_MATERIAL = " & Codigo_Produto)

                    ' History row: VL_ANTERIOR is the price before the update, VL_ATUALIZADO the
                    ' new price and VL_ULTIMA_COMPRA the item's unit purchase price, while ICMS,
                    ' PIS, COFINS, freight and other amounts are written as literal 0. Numbers get
                    ' commas turned into dots, and text fields have single quotes doubled for the
                    ' SQL literal.
                    ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_MATERIAIS_HISTORICO_MARKUP(    " &
                                                                    "CD_MATERIAL,            " &
                                                                    "CD_USUARIO,	        " &
                                                                    "DT_ATUALIZACAO,     " &
                                                                    "NR_DOCUMENTO,                " &
                                                                    "DS_ENTIDADE,                    " &
                                                                    "VL_ANTERIOR,                                     " &
                                                                    "VL_ATUALIZADO,		                            " &
                                                                    "VL_ULTIMA_COMPRA,                     " &
                                                                    "VL_ICMS,  " &
                                                                    "VL_PIS,   " &
                                                                    "VL_COFINS,    " &
                                                                    "VL_FRETE,  " &
                                                                    "VL_OUTRAS, " &
                                                                    "NR_PR_LUCRO,                                  " &
                                                                    "NR_PR_DESPESAS_FIXAS,                    " &
                                                                    "DS_MOTIVO)VALUES								           (" & Codigo_Produto & ", " &
                                                                                                                                           Codigo_Usuario & ", " &
                                                                                                                                           "GETDATE(),      '" & Replace(Numero_Documento, "'", "''") & "', '" &
                                                                                                                                           Replace(Mid(Entidade, 1, 100), "'", "''") & "', " &
                                                                                                                                           Replace(Valor_Produto, ",", ".") & ", " &
                                                                                                                                           Replace(Valor_Calculo_Sobre_Valor_Venda, ",", ".") & ", " &
                                                                                                                                           Replace(Valor_Calculo_Sobre_Valor_Unitario, ",", ".") & "," &
                                                                                                                                           "	  0," &
                                                                                                                                           "        0," &
                                                                                                                                           "        0 ," &
                                                                                                                                           "           0," &
                                                                                                                                           "         0," &
                                                                                                                                           "     " & Replace(Valor_Percentual_Lucro_Estimado, ",", ".") & ", " &
                                                                                                                                           Replace(Valor_Percentual_Despesa_Fixa, ",", ".") & ", 'GERADO VIA MARKUP')")

                Else

                    ' Same update without touching DT_ATUALIZACAO; it runs when the new price is
                    ' equal to or lower than the current one, so a lower price is written too.
                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_MATERIAIS SET VL_MINIMO_VENDA = " & Replace(Valor_Calculo_Sobre_Valor_Venda_Minimo, ",", ".") & ", VL_VENDA = " & Replace(Valor_Calculo_Sobre_Valor_Venda, ",", ".") & " WHERE CD_MATERIAL = " & Codigo_Produto)

                    ' The same history insert as the branch above, so both outcomes leave a row
                    ' marked 'GERADO VIA MARKUP'.
                    ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_MATERIAIS_HISTORICO_MARKUP(    " &
                                                        "CD_MATERIAL,            " &
                                                        "CD_USUARIO,	        " &
                                                        "DT_ATUALIZACAO,      " &
                                                        "NR_DOCUMENTO,               " &
                                                        "DS_ENTIDADE,                    " &
                                                        "VL_ANTERIOR,                                     " &
                                                        "VL_ATUALIZADO,		                            " &
                                                        "VL_ULTIMA_COMPRA,                     " &
                                                        "VL_ICMS,  " &
                                                        "VL_PIS,   " &
                                                        "VL_COFINS,    " &
                                                        "VL_FRETE,   " &
                                                        "VL_OUTRAS, " &
                                                        "NR_PR_LUCRO,                                  " &
                                                        "NR_PR_DESPESAS_FIXAS,                    " &
                                                        "DS_MOTIVO)VALUES								           (" & Codigo_Produto & ", " &
                                                                                                                                               Codigo_Usuario & ", " &
                                                                                                                                               "GETDATE(),      '" & Replace(Numero_Documento, "'", "''") & "', '" &
                                                                                                                                               Replace(Mid(Entidade, 1, 100), "'", "''") & "', " &
                                                                                                                                               Replace(Valor_Produto, ",", ".") & ", " &
                                                                                                                                               Replace(Valor_Calculo_Sobre_Valor_Venda, ",", ".") & ", " &
                                                                                                                                               Replace(Valor_Calculo_Sobre_Valor_Unitario, ",", ".") & "," &
                                                                                                                                               "	  0," &
                                                                                                                                               "        0," &
                                                                                                                                               "        0 ," &
                                                                                                                                               "           0," &
                                                                                                                                               "          0," &
                                                                                                                                               "     " & Replace(Valor_Percentual_Lucro_Estimado, ",", ".") & ", " &
                                                                                                                                               Replace(Valor_Percentual_Despesa_Fixa, ",", ".") & ", 'GERADO VIA MARKUP')")

                End If

                'Limpa a flag de edição dos preços para não duplicar a atualização no programa, pois Já foram realizadas as atualizações.
                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_MATERIAIS SET X_VL_VENDA_EDITADO_MARKUP = 0 WHERE CD_MATERIAL = " & Codigo_Produto)

                ' Runs only after every TBL_MATERIAIS change for this product above, with the same
                ' CD_MATERIAL condition and table name.
                Call Procedures.GravarMD5(String.Format("CD_MATERIAL = {0}", Codigo_Produto),
                                          "TBL_MATERIAIS",
                                          "")

                ' Price tables are touched only when the configuration asks for it and the user
                ' confirms; the question defaults to No.
                If Atualiza_Tabela_Preco_Edita_Preco_Custo Then

                    If MsgBox("Markup Configurado para Atualizar Tabelas de Preço!" & vbCrLf & _
                              "Confirma Atualizar Tabelas de Preço?", _
                               MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, _
                               My.Application.Info.Title) = MsgBoxResult.No Then
                        ' Answering No closes Rst_Valores_Markup, sets the status back to
                        ' "Pronto." and leaves.
                        If Rst_Valores_Markup.State = 1 Then Rst_Valores_Markup.Close()
                        frm_Principal.st_Status.Text = "Pronto."
                        Exit Sub
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tabela de Preços."
                    Application.DoEvents()
                    Dim Rst_Tabela_Preco As New ADODB.Recordset

                    With Rst_Tabela_Preco

                        .ActiveConnection = ConexaoBd.CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient

                        ' Visits every price-table item of this product for the current company
                        ' and the branch in ed_Filial.
                        Comando1 = "SELECT CD_ID, VL_UNITARIO FROM DBO.SEL_TABELA_PRECOS_ITENS WHERE (CD_MATERIAL = " & Codigo_Produto & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & CLng(ed_Filial.Text) & ")"
                        Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Tabela_Preco, Comando1)
                        Comando1 = String.Empty

                        If .RecordCount > 0 Then

                            ' Keeps the rule as it stood after the cost substitution, so each row
                            ' starts again from text that still has its @VL_UNITARIO placeholder.
                            Dim Produto_Markup_Tabela_Preco = Regra_Markup

                            Do While Not .EOF

                                ' Without a rule the row goes through the divisor formula; unless
                                ' Editado is set, the row's own VL_UNITARIO also becomes the cost,
                                ' so the table price is grossed up from itself. Example: a table
                                ' price of 50 with a sum of 57.25 gives 50 / 0.4275 ≈ 116.96.
                                If Trim(Regra_Markup) = "" Then

                                    Valor_Produto = .Fields("VL_UNITARIO").Value

                                    If Not Editado Then Valor_Custo_Medio = .Fields("VL_UNITARIO").Value

                                    Valor_Percentual_Aliquota_ICMS_Reducao = Valor_Aliquota_ICMS + Valor_Calculo_Aliquota_PIS + Valor_Calculo_Aliquota_COFINS + Valor_Percentual_Despesa_Fixa + Valor_Percentual_Lucro_Estimado
                                    Valor_Custo_Operacao_Total = 100 - Valor_Percentual_Aliquota_ICMS_Reducao
                                    Valor_Custo_Operacao_Total = Valor_Custo_Operacao_Total / 100
                                    Valor_Calculo_Sobre_Valor_Venda = Valor_Custo_Medio / Valor_Custo_Operacao_Total
                                Else

                                    Regra_Markup = Produto_Markup_Tabela_Preco
                                    Valor_Produto = .Fields("VL_UNITARIO").Value

                                    Regra_Markup = Replace(Replace(Regra_Markup, "@VL_OUTRAS_DESPESAS", 0, 1), ",", ".")
                                    Regra_Markup_Minimo = Replace(Replace(Regra_Markup, "@VL_OUTRAS_DESPESAS", 0, 1), ",", ".")
                                    ' The row's table price goes in through CDbl with its comma
                                    ' turned into a dot, so 49,9 becomes 49.9; this happens after
                                    ' the comma pass, so the inserted value is the only text this
                                    ' Replace changes.
                                    Regra_Markup = Replace(Regra_Markup, "@VL_UNITARIO", Replace(CDbl(.Fields("VL_UNITARIO").Value), ",", "."), 1)

                                    frm_Principal.st_Status.Text = "Aguarde... Calculando Regra Markup - Tabela Preço."
                                    Application.DoEvents()
                                    With Rst_Valores_Markup

                                        If .State = 1 Then .Close()

                                        ' Evaluated against the same note-item row as the main
                                        ' rule, selecting only VL_REGRA.
                                        Comando1 = "SELECT " & Replace(Regra_Markup, "@", "") & " AS VL_REGRA FROM DBO.SEL_NOTAS_EMITIDAS_ITENS_MARKUP WHERE (CD_NOTA = " & Codigo_Entrada & ") AND (CD_ITEM = " & Codigo_Item & ")"
                                        Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Valores_Markup, Comando1)
                                        Comando1 = String.Empty

                                        If .RecordCount > 0 Then

                                            Valor_Calculo_Sobre_Valor_Venda = .Fields("VL_REGRA").Value

                                        Else

                                            ' With no view row the price is 0, which is never
                                            ' above a positive table price, so such a row is left
                                            ' alone.
                                            Valor_Calculo_Sobre_Valor_Venda = "0"

                                        End If

                                    End With

                                End If

                                ' Table prices only go up: a row is rewritten only when the
                                ' computed price exceeds its current VL_UNITARIO.
                                If Valor_Calculo_Sobre_Valor_Venda > Valor_Produto Then

                                    ' Numero_Casas_Decimais_Vl_Unitario picks the format; Format
                                    ' returns a rounded string that is assigned back to the Double
                                    ' variables. A value outside 0 to 7 leaves both unformatted.
                                    Select Case Numero_Casas_Decimais_Vl_Unitario

                                        Case 0 'Para 0 Casas  "#0"

                                            Valor_Custo_Operacao = Format(Valor_Custo_Operacao, "#0")
                                            Valor_Calculo_Sobre_Valor_Venda = Format(Valor_Calculo_Sobre_Valor_Venda, "#0")

                                        Case 1 'Para 1 Casas  "##,#0.0"

                                            Valor_Custo_Operacao = Format(Valor_Custo_Operacao, "#,#0.0")
                                            Valor_Calculo_Sobre_Valor_Venda = Format(Valor_Calculo_Sobre_Valor_Venda, "#,#0.0")

                                        Case 2 'Para 2 Casas  "##,##0.00"

                                            Valor_Custo_Operacao = Format(Valor_Custo_Operacao, "#,##0.00")
                                            Valor_Calculo_Sobre_Valor_Venda = Format(Valor_Calculo_Sobre_Valor_Venda, "#,##0.00")

                                        Case 3 'Para 3 Casas  "##,###0.000"

                                            Valor_Custo_Operacao = Format(Valor_Custo_Operacao, "#,###0.000")
                                            Valor_Calculo_Sobre_Valor_Venda = Format(Valor_Calculo_Sobre_Valor_Venda, "#,###0.000")

                                        Case 4 'Para 4 Casas  "##,###0.0000"

                                            Valor_Custo_Operacao = Format(Valor_Custo_Operacao, "#,####0.0000")
                                            Valor_Calculo_Sobre_Valor_Venda = Format(Valor_Calculo_Sobre_Valor_Venda, "#,####0.0000")

                                        Case 5 'Para 5 Casas  "##,###0.00000"

                                            Valor_Custo_Operacao = Format(Valor_Custo_Operacao, "#,#####0.00000")
                                            Valor_Calculo_Sobre_Valor_Venda = Format(Valor_Calculo_Sobre_Valor_Venda, "#,#####0.00000")

                                        Case 6 'Para 6 Casas  "##,###0.000000"

                                            Valor_Custo_Operacao = Format(Valor_Custo_Operacao, "#,######0.000000")
                                            Valor_Calculo_Sobre_Valor_Venda = Format(Valor_Calculo_Sobre_Valor_Venda, "#,######0.000000")

                                        Case 7 'Para 7 Casas  "##,###0.0000000"

                                            Valor_Custo_Operacao = Format(Valor_Custo_Operacao, "#,#######0.0000000")
                                            Valor_Calculo_Sobre_Valor_Venda = Format(Valor_Calculo_Sobre_Valor_Venda, "#,#######0.0000000")

                                    End Select

                                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Valores Tabela de Preços."
                                    Application.DoEvents()
                                    ' The row is addressed by its CD_ID, with dots as the decimal
                                    ' separator in the price.
                                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_TABELA_PRECOS_ITENS SET VL_UNITARIO = " & Replace(Valor_Calculo_Sobre_Valor_Venda, ",", ".") & " WHERE CD_ID = " & .Fields("CD_ID").Value)

                                    ' Cost is written only when the configuration flag is set and
                                    ' the note item's operation cost is positive; it is the same
                                    ' value for every row.
                                    If Edicao_Preco_Venda Then
                                        If Valor_Custo_Operacao > 0 Then
                                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Custo Item Tabela de Preço."
                                            Application.DoEvents()
                                            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_TABELA_PRECOS_ITENS SET VL_CUSTO = " & Replace(Valor_Custo_Operacao, ",", ".") & " WHERE CD_ID = " & .Fields("CD_ID").Value)
                                        End If
                                    End If

                                End If

                                ' Advancing on every row, updated or not, is what lets the loop
                                ' reach EOF.
                                .MoveNext()
                            Loop

                        End If

                        .Close()
                        Rst_Tabela_Preco = Nothing

                    End With
                End If

                ' State 1 means open; Rst_Valores_Markup may have been opened in the rule branch,
                ' in the table loop, or not at all.
                If Rst_Valores_Markup.State = 1 Then Rst_Valores_Markup.Close()
                Rst_Valores_Markup = Nothing

            End If

            ' Reached both when markup is off for the CME and after a full run.
            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            ' Cancelling the transaction is wrapped on its own so that a failure there is
            ' swallowed and the original error is still reported.
            Try
                Procedures.Transacao_Cancelar(Me)
            Catch
            End Try
            ' The method name is appended so the report shows where the error happened.
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>The markup value rounded to the configured number of decimals (NR_ARREDONDAMENTO_MARKUP; none set keeps two).</summary>
    Private Function Arredonda_Valor(ByVal Valor As Double, ByVal Casas_Decimais As String) As Double
        ' A non-numeric decimals text, not only a missing one, falls back to 2; midpoints move
        ' away from zero, so 2.5 with 0 decimals gives 3, where Math.Round's default would give 2.
        Return Math.Round(Valor, If(IsNumeric(Casas_Decimais), CInt(Casas_Decimais), 2), MidpointRounding.AwayFromZero)
    End Function

End Class
