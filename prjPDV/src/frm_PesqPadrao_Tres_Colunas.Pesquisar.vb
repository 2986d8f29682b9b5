' Runs the search behind a shared three-column lookup form. The name of the calling form picks
' which table or view is queried, which code column is matched exactly and which text columns can
' be matched with LIKE. Pesquisar reads the search text, the chosen field (cmb_Campos) and the
' match method (cmb_Metodo), and builds a WHERE clause and a SELECT that renames the three shown
' columns to DS_CAMPO_HUM, DS_CAMPO_DOIS and DS_CAMPO_TRES. It then fills a DataSet through
' Set_Data_Pesquisa and binds the result through one BindingSource to both the navigator bar and
' the grid. frm_Chamou decides the branch and falls back to frm_Nome when empty; any exception
' goes to Trata_Erros.
Imports System.Data.SqlClient
Imports ADODB
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Utilitarios

Partial Public Class frm_PesqPadrao_Tres_Colunas
    Inherits Form

    ''' <summary>
    ''' Builds and runs one lookup query from the current form state, then binds the result to the
    ''' grid and the navigator. A branch exists for each supported calling form. A caller that
    ''' matches no branch produces no query and no message.
    ''' </summary>
    Private Sub Pesquisar()

        Try

            ' An empty caller name is replaced by frm_Nome, so frm_Nome must also name one of the
            ' cases below for a search to run. The value is written back to the field and stays
            ' set for later calls.
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            ' Tabela doubles as a flag: it stays empty unless a Case below matches. The check
            ' after the Select uses that to stop before touching the database.
            Dim Tabela As String = ""
            Dim Condicao As String = ""
            Dim Sql As String = ""
            ' A new DataSet and BindingSource are created on every call. Each search therefore
            ' rebinds the grid to fresh results instead of adding rows to the previous ones.
            Dim dsp As New DataSet
            Dim bsp As New BindingSource


            ' Apostrophes are removed from the textbox itself before the text goes inside the
            ' quoted LIKE literals below. The user sees the stripped text, so searching O'Brien
            ' actually searches OBrien.
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "")


            ' If Get_Texto_Pesquisa returns False, the method leaves before the branch is chosen
            ' and before any status text or loading indicator is shown.
            If Get_Texto_Pesquisa(txt_Texto, False) = False Then Exit Sub

            ' Each Case lists the exact form names that share one source. To add a caller, append
            ' its name to the matching list; a name found in no list makes the method exit
            ' silently.
            Select Case frm_Chamou
                Case "frmCadastroPOS"
                    ' The base condition keeps only rows with a positive key and gives every
                    ' optional filter something to join with AND. With empty text, every row with
                    ' CD_ID > 0 is returned.
                    Condicao = "(CD_ID > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        ' Field index 0 always matches the numeric code exactly. Indexes 1 and 2
                        ' match the text columns of that branch. An index with no Case adds no
                        ' filter and leaves just the base condition.
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                ' Val reads the leading number and ignores the rest, so "12abc"
                                ' gives 12 and the filter becomes CD_ID =12. Text with no leading
                                ' digits gives 0, which together with CD_ID > 0 returns no rows.
                                Condicao &= " AND (CD_ID =" & Val(txt_Texto.Text) & ")"
                            Case 1
                                ' Method index 0 is a starts-with match; any other index is a
                                ' contains match. For the text ABC, the first gives DS_NOME Like
                                ' 'ABC%' and the second gives Like '%ABC%'.
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_NOME Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_NOME Like '%" & txt_Texto.Text & "%')"
                                End If
                            Case 2
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_SERIE Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_SERIE Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If
                    ' For field 1, contains method and text ABC, this produces: SELECT CD_ID AS
                    ' DS_CAMPO_HUM, DS_NOME AS DS_CAMPO_DOIS, DS_SERIE AS DS_CAMPO_TRES FROM
                    ' DBO.TBL_POS WHERE ((CD_ID > 0) AND (DS_NOME Like '%ABC%')) ORDER BY CD_ID.
                    Sql = "SELECT " &
                              "CD_ID AS DS_CAMPO_HUM, " &
                              "DS_NOME AS DS_CAMPO_DOIS, " &
                              "DS_SERIE AS DS_CAMPO_TRES " &
                          "FROM " &
                              "DBO.TBL_POS " &
                          "WHERE " &
                              "(" & Condicao & ") " &
                          "ORDER BY " &
                              "CD_ID"
                    ' Tabela is also the DataSet table name used for the fill and for DataMember,
                    ' so it must be set in the same branch as Sql.
                    Tabela = "DBO.TBL_POS"
                ' Both index lookup callers share the contracts index view. Field 1 filters
                ' DS_INDICE, while the third grid column shows DS_TIPO, which cannot be searched
                ' here.
                Case "frm_Contratos_Gestao_Indices_Indices", "frm_Contratos_Gestao_Indices" ' Administração Indices de Gestão de Contratos
                    Condicao = "(CD_INDICE > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                Condicao &= " AND (CD_INDICE =" & Val(txt_Texto.Text) & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_INDICE Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_INDICE Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If
                    Sql = "SELECT " &
                              "CD_INDICE AS DS_CAMPO_HUM, " &
                              "DS_INDICE AS DS_CAMPO_DOIS, " &
                              "DS_TIPO AS DS_CAMPO_TRES " &
                          "FROM " &
                              "DBO.SEL_CONTRATOS_GESTAO_INDICES " &
                          "WHERE " &
                              "(" & Condicao & ") " &
                          "ORDER BY " &
                              "CD_INDICE"
                    Tabela = "DBO.SEL_CONTRATOS_GESTAO_INDICES"
                ' Only the code and DS_FILIAL can be filtered. The environment number NR_AMBIENTE
                ' is shown but not searchable, so choosing field 2 returns every configuration.
                Case "frm_NFCe_Configuracoes"
                    Condicao = "(CD_CONFIGURACAO > 0)"
                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                Condicao &= " AND (CD_CONFIGURACAO =" & Val(txt_Texto.Text) & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_FILIAL Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_FILIAL Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If
                    Sql = "SELECT " &
                          "CD_CONFIGURACAO AS DS_CAMPO_HUM, " &
                              "DS_FILIAL AS DS_CAMPO_DOIS, " &
                              "NR_AMBIENTE AS DS_CAMPO_TRES " &
                          "FROM " &
                              "DBO.SEL_NFCE_CONFIGURACOES " &
                          "WHERE " &
                              "(" & Condicao & ") " &
                          "ORDER BY " &
                              "CD_CONFIGURACAO"
                    Tabela = "DBO.SEL_NFCE_CONFIGURACOES"
                ' This is the only configuration branch with two searchable text columns. Field 1
                ' filters DS_EMPRESA and field 2 filters DS_FILIAL, matching the order of the
                ' second and third output columns.
                Case "frm_Compras_Configuracoes"
                    Condicao = "(CD_CONFIGURACAO > 0)"

                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                Condicao &= " AND (CD_CONFIGURACAO =" & Val(txt_Texto.Text) & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_EMPRESA Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_EMPRESA Like '%" & txt_Texto.Text & "%')"
                                End If
                            Case 2
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_FILIAL Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_FILIAL Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If
                    Sql = "SELECT " &
                              "CD_CONFIGURACAO AS DS_CAMPO_HUM, " &
                              "DS_EMPRESA AS DS_CAMPO_DOIS, " &
                              "DS_FILIAL AS DS_CAMPO_TRES " &
                          "FROM " &
                              "DBO.SEL_CONFIGURACOES_COMPRAS " &
                          "WHERE " &
                              "(" & Condicao & ") " &
                          "ORDER BY " &
                              "CD_CONFIGURACAO"
                    Tabela = "DBO.SEL_CONFIGURACOES_COMPRAS"
                ' Same shape as the NFC-e branch: code, DS_FILIAL and NR_AMBIENTE, but read from
                ' the NFS-e configuration view.
                Case "frm_NFSe_Configuracoes"
                    Condicao = "(CD_CONFIGURACAO > 0)"

                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                Condicao &= " AND (CD_CONFIGURACAO =" & Val(txt_Texto.Text) & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_FILIAL Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_FILIAL Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If
                    Sql = "SELECT " &
                              "CD_CONFIGURACAO AS DS_CAMPO_HUM, " &
                              "DS_FILIAL AS DS_CAMPO_DOIS, " &
                              "NR_AMBIENTE AS DS_CAMPO_TRES " &
                          "FROM " &
                              "DBO.SEL_NFSE_CONFIGURACOES " &
                          "WHERE " &
                              "(" & Condicao & ") " &
                          "ORDER BY " &
                              "CD_CONFIGURACAO"
                    Tabela = "DBO.SEL_NFSE_CONFIGURACOES"
                ' Same shape again, over the NF-e configuration view. Field 2 is not handled, so
                ' it lists all rows with a positive key.
                Case "frm_NFe_Configuracoes"
                    Condicao = "(CD_CONFIGURACAO > 0)"

                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                Condicao &= " AND (CD_CONFIGURACAO =" & Val(txt_Texto.Text) & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_FILIAL Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_FILIAL Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If
                    Sql = "SELECT " &
                              "CD_CONFIGURACAO AS DS_CAMPO_HUM, " &
                              "DS_FILIAL AS DS_CAMPO_DOIS, " &
                              "NR_AMBIENTE AS DS_CAMPO_TRES " &
                          "FROM " &
                              "DBO.SEL_NFE_CONFIGURACOES " &
                          "WHERE " &
                              "(" & Condicao & ") " &
                          "ORDER BY " &
                              "CD_CONFIGURACAO"
                    Tabela = "DBO.SEL_NFE_CONFIGURACOES"
                ' Same shape over the CT-e configuration view. Only the view name differs from the
                ' three branches above.
                Case "frm_CTe_Configuracoes"
                    Condicao = "(CD_CONFIGURACAO > 0)"

                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                Condicao &= " AND (CD_CONFIGURACAO =" & Val(txt_Texto.Text) & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_FILIAL Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_FILIAL Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If
                    Sql = "SELECT " &
                              "CD_CONFIGURACAO AS DS_CAMPO_HUM, " &
                              "DS_FILIAL AS DS_CAMPO_DOIS, " &
                              "NR_AMBIENTE AS DS_CAMPO_TRES " &
                          "FROM " &
                              "DBO.SEL_CTE_CONFIGURACOES " &
                          "WHERE " &
                              "(" & Condicao & ") " &
                          "ORDER BY " &
                              "CD_CONFIGURACAO"
                    Tabela = "DBO.SEL_CTE_CONFIGURACOES"
                ' Both e-mail configuration callers share this branch. Fields 1 and 2 search the
                ' configuration description and DS_SMTP, in the order they appear as output
                ' columns two and three.
                Case "frm_Email_Configuracao_Email_Configuracao", "frm_Usuarios_Email_Configuracao"
                    Condicao = "(CD_CONFIGURACAO > 0)"

                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                Condicao &= " AND (CD_CONFIGURACAO =" & Val(txt_Texto.Text) & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_CONFIGURACAO Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_CONFIGURACAO Like '%" & txt_Texto.Text & "%')"
                                End If
                            Case 2
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_SMTP Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_SMTP Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    Sql = "SELECT " &
                              "CD_CONFIGURACAO AS DS_CAMPO_HUM, " &
                              "DS_CONFIGURACAO AS DS_CAMPO_DOIS, " &
                              "DS_SMTP AS DS_CAMPO_TRES " &
                          "FROM " &
                              "DBO.SEL_CONFIGURACOES_EMAIL " &
                          "WHERE " &
                              "(" & Condicao & ") " &
                          "ORDER BY " &
                              "CD_CONFIGURACAO"
                    Tabela = "DBO.SEL_CONFIGURACOES_EMAIL"
                ' Six different callers search countries here. The third column carries
                ' CD_PAIS_BACEN from the same row, and only the code and DS_PAIS can be filtered.
                Case "frm_Pais_Pais", "frm_Estados_Pais", "frm_Ordem_Servico_Pais_Origem", "frm_Ordem_Servico_Pais_Destino", "frm_Ordem_Servico_Pais_Origem_Carga", "frm_Ordem_Servico_Pais_Destino_Carga"
                    Condicao = "(CD_PAIS > 0)"

                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                Condicao &= " AND (CD_PAIS =" & Val(txt_Texto.Text) & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_PAIS Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_PAIS Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If

                    Sql = "SELECT " &
                              "CD_PAIS AS DS_CAMPO_HUM, " &
                              "DS_PAIS AS DS_CAMPO_DOIS, " &
                              "CD_PAIS_BACEN AS DS_CAMPO_TRES " &
                          "FROM " &
                              "DBO.TBL_ENDERECO_PAIS " &
                          "WHERE " &
                              "(" & Condicao & ") " &
                          "ORDER BY " &
                              "CD_PAIS"
                    Tabela = "DBO.TBL_ENDERECO_PAIS"
                ' The state lookup is shared by every form in this list. DS_UF is returned as the
                ' third column, but field 2 adds no filter, so searching by UF text shows all
                ' states.
                Case "frm_Estados_Estados", "frm_Rel_Fiscal_Estados", "frm_Transportador_Veiculos_Estados",
                     "frm_Transportador_Veiculos_Reboque_Estados", "frm_Transportador_Veiculos_Reboque_Extra_Estados",
                     "frm_Cidades_Estados", "frm_Grade_Tributaria_Itens_Estados", "frm_Materiais_Indice_Margem_Lucro_Estados",
                     "frm_Filial_Substituto_Tributario_Estados", "frm_Materiais_Margem_ST_Estados_Estados", "frm_Rel_Cadastros_UF_Estados",
                        "frm_NotaFiscal_Entrada_Documento_Arrecadacao_Estados"

                    Condicao = "(CD_ESTADO > 0)"

                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                Condicao &= " AND (CD_ESTADO =" & Val(txt_Texto.Text) & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_ESTADO Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_ESTADO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If
                    Sql = "SELECT " &
                              "CD_ESTADO AS DS_CAMPO_HUM, " &
                              "DS_ESTADO AS DS_CAMPO_DOIS, " &
                              "DS_UF AS DS_CAMPO_TRES " &
                          "FROM " &
                              "DBO.TBL_ENDERECO_ESTADOS " &
                          "WHERE " &
                              "(" & Condicao & ") " &
                          "ORDER BY " &
                              "CD_ESTADO"
                    Tabela = "DBO.TBL_ENDERECO_ESTADOS"
                ' The base condition names its column with the table prefix, while the optional
                ' filters use the bare CD_LINHA and DS_LINHA. Both refer to the same single table
                ' in FROM.
                Case "frm_Financeiro_Cheques_Emitidos_Movimentacao_Linha", "frm_Financeiro_Cheques_Recebidos_Movimentacao_Linha"
                    Condicao = "(TBL_FINANCEIRO_CHEQUES_LINHAS.CD_LINHA > 0)"

                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                Condicao &= " AND (CD_LINHA =" & Val(txt_Texto.Text) & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_LINHA Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_LINHA Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If
                    Sql = "SELECT " &
                              "CD_LINHA AS DS_CAMPO_HUM, " &
                              "DS_LINHA AS DS_CAMPO_DOIS, " &
                              "DS_GRUPO AS DS_CAMPO_TRES " &
                          "FROM " &
                              "DBO.TBL_FINANCEIRO_CHEQUES_LINHAS " &
                          "WHERE " &
                              "(" & Condicao & ") " &
                          "ORDER BY " &
                              "CD_LINHA"
                    Tabela = "DBO.TBL_FINANCEIRO_CHEQUES_LINHAS"
                ' All unit callers read the units view. The abbreviation DS_ABREVIATURA is
                ' displayed as the third column but is not one of the searchable fields.
                Case "frm_Materiais_Unidade_Unidade", "frm_Outras_Notas_Itens_Unidade", "frm_Servicos_Unidade", "frm_Materiais_Unidade", "frm_Lotes_Unidade",
                    "frm_NotaFiscal_Entrada_Itens_Unidade", "frm_Requisicao_Itens_Unidade", "frm_Materiais_Fornecedor_Unidade"

                    Condicao = "(CD_UNIDADE > 0)"

                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                Condicao &= " AND (CD_UNIDADE =" & Val(txt_Texto.Text) & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_UNIDADE Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_UNIDADE Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If
                    Sql = "SELECT " &
                              "CD_UNIDADE AS DS_CAMPO_HUM, " &
                              "DS_UNIDADE AS DS_CAMPO_DOIS, " &
                              "DS_ABREVIATURA AS DS_CAMPO_TRES " &
                          "FROM " &
                              "DBO.SEL_MATERIAIS_UNIDADE " &
                          "WHERE " &
                              "(" & Condicao & ") " &
                          "ORDER BY " &
                              "CD_UNIDADE"
                    Tabela = "DBO.SEL_MATERIAIS_UNIDADE"
                ' Field 2 applies LIKE to NR_CNAE, so a partial CNAE such as 47 finds codes
                ' starting with 47 under starts-with, or containing it under contains.
                Case "frm_Atividade_Federal_Atividade_Federal", "frm_Clientes_Atividade_Federal", "frm_Vendedor_Atividade_Federal",
                    "frm_Fornecedor_Atividade_Federal", "frm_Transportador_Atividade_Federal"
                    Condicao = "(CD_ATIVIDADE_FEDERAL > 0)"

                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                Condicao &= " AND (CD_ATIVIDADE_FEDERAL =" & Val(txt_Texto.Text) & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_ATIVIDADE_FEDERAL Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_ATIVIDADE_FEDERAL Like '%" & txt_Texto.Text & "%')"
                                End If
                            Case 2
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (NR_CNAE Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (NR_CNAE Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If
                    Sql = "SELECT " &
                              "CD_ATIVIDADE_FEDERAL AS DS_CAMPO_HUM, " &
                              "DS_ATIVIDADE_FEDERAL AS DS_CAMPO_DOIS, " &
                              "NR_CNAE AS DS_CAMPO_TRES " &
                          "FROM " &
                              "DBO.SEL_ATIVIDADE_FEDERAL " &
                          "WHERE " &
                              "(" & Condicao & ") " &
                          "ORDER BY " &
                              "CD_ATIVIDADE_FEDERAL"
                    Tabela = "DBO.SEL_ATIVIDADE_FEDERAL"
                ' Form registry lookup. Field 1 matches the description and field 2 matches
                ' DS_NOMEFORM, both with the starts-with or contains choice.
                Case "frm_Formularios_Formularios"
                    Condicao = "(CD_FORMULARIO > 0)"

                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                Condicao &= " AND (CD_FORMULARIO =" & Val(txt_Texto.Text) & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_FORMULARIO Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_FORMULARIO Like '%" & txt_Texto.Text & "%')"
                                End If
                            Case 2
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_NOMEFORM Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_NOMEFORM Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If
                    Sql = "SELECT " &
                              "CD_FORMULARIO AS DS_CAMPO_HUM, " &
                              "DS_FORMULARIO AS DS_CAMPO_DOIS, " &
                              "DS_NOMEFORM AS DS_CAMPO_TRES " &
                          "FROM " &
                              "DBO.SEL_FORMULARIOS " &
                          "WHERE " &
                              "(" & Condicao & ") " &
                          "ORDER BY " &
                              "CD_FORMULARIO"
                    Tabela = "DBO.SEL_FORMULARIOS"
                ' Every warehouse caller in this long list goes through one branch, so a change
                ' here affects all of them at once.
                Case "frm_Materiais_Almoxarifado", "frm_Pedidos_Configuracoes_Almoxarifado", "frm_Pedidos_Balcao_Almoxarifado",
                        "frm_Pedidos_Rapido_Almoxarifado", "frm_Importar_NFe_Almoxarifado", "frm_Importar_CTe_Almoxarifado",
                         "frm_Materiais_Ficha_Tecnica_Almoxarifado", "frm_Importar_NFe_NotaFiscal_Entrada_Almoxarifado", "frm_Importar_NFe_Outras_Notas_Almoxarifado",
                         "frm_Materiais_Almoxarifado_Transferencias_Almoxarifado_Saida", "frm_Materiais_Almoxarifado_Transferencias_Almoxarifado_Entrada",
                         "frm_Consulta_Estoque_Almoxarifado", "frm_Rel_Materiais_Almoxarifado", "frm_Materiais_Contagem_Estoque_Itens_Almoxarifado",
                         "frm_Filial_Almoxarifado", "frm_Fracionamento_Saida_Almoxarifado", "frm_Fracionamento_Entrada_Almoxarifado", "frm_Ordem_Producao_Produto_Produzido_Almoxarifado",
                         "frm_Ordem_Producao_Consumo_Almoxarifado", "frm_Pedidos_Itens_Almoxarifado", "frm_Orcamentos_Itens_Almoxarifado", "frm_Requisicao_Itens_Almoxarifado",
                         "frm_NotaFiscal_Entrada_Itens_Almoxarifado", "frm_Notas_Faturamento_Itens_Almoxarifado", "frm_Outras_Notas_Itens_Almoxarifado",
                        "frm_Vendedor_Almoxarifado", "frm_Materiais_Ordem_Producao_Tabela_Producao_Itens_Almoxarifado"
                    ' Unlike the other branches, the base condition also writes the current
                    ' Codigo_Empresa and Codigo_Filial into the clause. Even with empty text, only
                    ' warehouses of the active company and branch are listed.
                    Condicao = "(CD_ALMOXARIFADO > 0) AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ")"

                    If Trim(txt_Texto.Text) <> "" Then
                        Select Case cmb_Campos.SelectedIndex
                            Case 0
                                Condicao &= " AND (CD_ALMOXARIFADO =" & Val(txt_Texto.Text) & ")"
                            Case 1
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    ' Here field 1 filters DS_OBS and field 2 filters
                                    ' DS_ALMOXARIFADO, the reverse of their output order, where
                                    ' DS_ALMOXARIFADO is the second column and DS_OBS the third.
                                    Condicao &= " AND (DS_OBS Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_OBS Like '%" & txt_Texto.Text & "%')"
                                End If
                            Case 2
                                If cmb_Metodo.SelectedIndex = 0 Then
                                    Condicao &= " AND (DS_ALMOXARIFADO Like '" & txt_Texto.Text & "%')"
                                Else
                                    Condicao &= " AND (DS_ALMOXARIFADO Like '%" & txt_Texto.Text & "%')"
                                End If
                        End Select
                    End If
                    ' This is the only query with a fourth column, X_PERMITE_VENDER, which is kept
                    ' under its own name in the filled table alongside the three aliased ones.
                    Sql = "SELECT " &
                              "CD_ALMOXARIFADO AS DS_CAMPO_HUM, " &
                              "DS_ALMOXARIFADO AS DS_CAMPO_DOIS, " &
                              "DS_OBS AS DS_CAMPO_TRES, " &
                          "X_PERMITE_VENDER " &
                          "FROM " &
                              "DBO.TBL_MATERIAIS_ALMOXARIFADO " &
                          "WHERE " &
                              "(" & Condicao & ") " &
                          "ORDER BY " &
                              "CD_ALMOXARIFADO"
                    Tabela = "DBO.TBL_MATERIAIS_ALMOXARIFADO"
            End Select

            ' Reached with an empty Tabela only when frm_Chamou matched no Case. The method
            ' returns without querying, without a message and without changing the status text.
            If Tabela = "" Then Exit Sub

            ' DoEvents lets the status bar repaint before the query blocks the UI thread; without
            ' it the waiting message might never be drawn.
            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."
            System.Windows.Forms.Application.DoEvents()

            ' Loading_Inicia and Loading_Fim bracket the fill and bind steps and are called on the
            ' same path within this method.
            Call Loading_Inicia()

            ' Fills dsp from Sql and passes Tabela as the name of the table to read back below.
            Set_Data_Pesquisa(Sql, dsp, Tabela, 0)

            bsp.DataSource = dsp
            ' dsp.Tables(Tabela) returns Nothing if the fill did not create a table with exactly
            ' that name. Reading TableName then throws, and the Catch below reports it.
            bsp.DataMember = dsp.Tables(Tabela).TableName
            ' The navigator and the grid share one BindingSource, so moving with the navigator bar
            ' moves the grid's current row, and the reverse.
            Nav_Bar.BindingSource = bsp
            dgv_Pesquisa.DataSource = bsp

            ' An empty result only shows an informational message; the grid stays bound to the
            ' empty table, so earlier results are not kept.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else '- Se tudo correu acima sem erro, então coloco o foco no Datagrid
                dgv_Pesquisa.Focus()
            End If

            ' Closes the loading indicator started before the fill, after the grid has been bound
            ' and the empty-result message, if any, has been closed.
            Call Loading_Fim()

            Condicao = String.Empty
            Sql = String.Empty


            ' "Pronto." appears only on a path that reached the end of the Try. After an error the
            ' status bar still shows the waiting text.
            st_Pesquisa.Text = "Pronto."

        Catch ex As Exception

            ' The message sent to Trata_Erros adds the current method's name, found through
            ' reflection, so the report names Pesquisar together with this form's Name.
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

End Class
