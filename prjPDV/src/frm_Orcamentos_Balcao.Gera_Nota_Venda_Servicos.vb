' Builds a service invoice from the counter quote open in the form, using the service lines the
' current user has staged in TMP_IMPORTAR_LANCAMENTOS. It checks the inputs, adds one header row
' to TBL_NOTAS_FATURAMENTO and reads back its generated CD_LANCAMENTO. For each staged service
' line it finds a nature code (CME), inserts an item with INSERT...SELECT and runs the tax
' procedure. It also marks each source service order and each linked quote with status 2. State is
' shared through module fields: Codigo_Usuario, Codigo_Empresa and Codigo_Filial scope every
' query, Aliquota_* carry rates into each insert, and Codigo_Pesquisado passes the new launch code
' back to the caller.
Imports System.Security.Cryptography
Imports ADODB
Imports nMivorio.Configuracoes.Empresas
Imports nMivorio.Configuracoes.Usuarios
Imports NFe.Classes
Imports NFe.Classes.Informacoes.Cobranca
Imports NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual
Imports NFe.Classes.Informacoes.Detalhe.Tributacao.Municipal
Imports NFe.Classes.Informacoes.Detalhe.Tributacao.Municipal.Tipos
Imports Outros
Imports PDV.CADASTROS.Entidades
Imports Mivorio.Configuracoes
Imports Mivorio.Mapper
Imports System.Data.SqlClient
Imports System.Reflection

Imports Mivorio.Extensoes

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when there is nothing to invoice or the note was built. Returns False when
    ''' validation fails or an exception reaches the Catch, because the Catch path never assigns the
    ''' return value and a Boolean function defaults to False.
    ''' </summary>
    Private Function Gera_Nota_Venda_Servicos() As Boolean

        Try
            Dim SQL As String
            SQL = ""

            ' lbl_Cod is later concatenated into the TBL_ORCAMENTOS and TBL_ORDEM_SERVICO queries.
            ' A non-numeric value stops here, before any row is written.
            If Not IsNumeric(lbl_Cod.Text) Then Gera_Nota_Venda_Servicos = False : Exit Function

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Existem Serviço a Importar."
            Application.DoEvents()

            ' When the user has no staged row flagged X_SERVICO = 1, the method reports success
            ' with Codigo_Pesquisado set to 0. The caller therefore gets True but no note.
            If Busca_Count("TMP_IMPORTAR_LANCAMENTOS", "X_SERVICO = 1 AND CD_USUARIO = " & Codigo_Usuario) <= 0 Then
                Codigo_Pesquisado = 0
                Gera_Nota_Venda_Servicos = True : Exit Function
            End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Série NFS/NFS-e."
            Application.DoEvents()
            ' The default NFS series for this company and branch must be numeric, because it
            ' becomes CD_SERIE_NF on the header. Any other value aborts with a message pointing to
            ' the quote settings screen.
            Dim Serie_Servico As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_SERIE_PADRAO_NFS", "TBL_CONFIGURACOES_ORCAMENTOS", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)
            If Not IsNumeric(Serie_Servico) Then
                Call MsgBox("Nota Fiscal de Serviço não pode ser Gerada!" & vbNewLine & _
                            "Não Existe Nenhuma Série para NFS/NFS-e Cadastrado. " &
                            "Verifique as Configurações de Orçamentos." & vbNewLine & _
                            "[Menu / Faturamento / Orçamentos / Configurações]", vbExclamation, My.Application.Info.Title)
                Gera_Nota_Venda_Servicos = False : Exit Function
            End If
            ' The Integer 0 is converted to the string "0", so Nr_Ordem_Compra is never blank
            ' here. As a result the header receives "0" as NR_ORDEM_COMPRA, not DBNull.
            Dim Tipo_Base_Calculo_Icms As String = 0
            Dim Ordem_Compra As String = 0
            Dim Nr_Ordem_Compra As String = 0

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()
            ' Staged rows flagged X_SERVICO = 0 are deleted for this user before the item loop.
            ' After this, the loop that selects every staged row of the user only sees the
            ' remaining rows.
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE X_SERVICO = 0 AND CD_USUARIO = " & Codigo_Usuario)

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Atualiza Data Saída NF."
            Application.DoEvents()
            'Pergunta se Deve Atualizar Data/Hora da Saída para Data de Emissão das Notas no Parametro da Filial
            Dim Atualiza_Dt_Saida As Boolean = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "X_DATA_HORA_SAIDA_NF", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)

            Dim Dt_Saida, Hr_Saida As String
            Dt_Saida = ""
            Hr_Saida = ""
            If Atualiza_Dt_Saida Then
                ' The calls with arguments 1 and 3 supply the values kept as the exit date and the
                ' exit hour.
                Dt_Saida = Busca_DataHora_Servidor(1)
                Hr_Saida = Busca_DataHora_Servidor(3)
            End If

            Call Verifica_Importa_Obs_Item(Me, 0)

            Call Ajusta_NrItens()

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados da Nota Fiscal de Serviço."
            Application.DoEvents()
            ' The server timestamp in format 4 fills DT_CADASTRO and DT_ATUALIZACAO. DT_EMISSAO
            ' comes from the separate Dt_Servidor field instead.
            Dim Data As String = Busca_DataHora_Servidor(4)
            Dim Cd_Lancamento As String = ""
            ' The presence indicator is read from the invoicing configuration of this company and
            ' branch and copied unchanged to the header's NR_IND_PRES.
            Dim ind_pres As Integer = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "NR_IND_PRES", "TBL_NOTAS_FATURAMENTO_CONFIGURACOES", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)
            Dim Rst_Dados As New ADODB.Recordset
            Rst_Dados.ActiveConnection = ConexaoBd.CnBanco
            Rst_Dados.CursorLocation = CursorLocationEnum.adUseClient
            ' Filtering on CD_LANCAMENTO = 0 is expected to return no rows. The recordset serves
            ' only as an updatable, client-side view of the table's columns for AddNew.
            SQL = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO WHERE (CD_LANCAMENTO = 0)"

            Rst_Dados.Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
            SQL = String.Empty

            ' All header fields are set on the new row before the single Update. CD_STATUS starts
            ' at 1.
            Rst_Dados.AddNew()
            Rst_Dados!CD_USUARIO = Codigo_Usuario
            Rst_Dados!CD_USUARIOAT = Codigo_Usuario
            Rst_Dados!CD_EMPRESA = Codigo_Empresa
            Rst_Dados!CD_FILIAL = Codigo_Filial

            Rst_Dados!CD_CLIENTE = txt_Cliente.Text
            Rst_Dados!CD_STATUS = 1
            Rst_Dados!CD_ORCAMENTO = lbl_Cod.Text
            Rst_Dados!CD_CARTEIRA = txt_Carteira.Text
            Rst_Dados!CD_FORMA_PAGAMENTO = txt_FrPagto.Text
            Rst_Dados!CD_FRETE = txt_Frete.Text
            Rst_Dados!CD_VENDEDOR = txt_Vendedor.Text
            Rst_Dados!CD_SERIE_NF = Serie_Servico
            Rst_Dados!CD_ORIGEM_DADOS = 18  'ORCAMENTO BALCÃO
            ' Empty date and hour strings are written as DBNull rather than as blank text, so the
            ' columns stay unset when the branch flag is off.
            If Trim(Dt_Saida) <> "" Then
                Rst_Dados!DT_SAIDA = Dt_Saida
            Else
                Rst_Dados!DT_SAIDA = System.DBNull.Value
            End If
            If Trim(Hr_Saida) <> "" Then
                Rst_Dados!HR_SAIDA = Hr_Saida
            Else
                Rst_Dados!HR_SAIDA = System.DBNull.Value
            End If
            ' Each optional link (obra, carrier, referring seller, buying person) is copied only
            ' when its text is numeric. Anything else, including an empty box, is stored as
            ' DBNull.
            If IsNumeric(txt_Obra.Text) Then
                Rst_Dados!CD_OBRA = txt_Obra.Text
            Else
                Rst_Dados!CD_OBRA = System.DBNull.Value
            End If

            If IsNumeric(txt_Transportador.Text) Then
                Rst_Dados!CD_TRANSPORTADOR = txt_Transportador.Text
            Else
                Rst_Dados!CD_TRANSPORTADOR = System.DBNull.Value
            End If
            If IsNumeric(txt_Vendedor_Indicador_Venda.Text) Then
                Rst_Dados!CD_VENDEDOR_INDICADOR = txt_Vendedor_Indicador_Venda.Text
            Else
                Rst_Dados!CD_VENDEDOR_INDICADOR = System.DBNull.Value
            End If
            If IsNumeric(lbl_Pessoa_Compradora.Text) Then
                Rst_Dados!CD_ENTIDADE_AUTORIZADA = lbl_Pessoa_Compradora.Text
            Else
                Rst_Dados!CD_ENTIDADE_AUTORIZADA = System.DBNull.Value
            End If

            Rst_Dados!DT_EMISSAO = Dt_Servidor
            Rst_Dados!DT_CADASTRO = Data
            Rst_Dados!DT_ATUALIZACAO = Data
            If Trim(Nr_Ordem_Compra) <> "" Then
                Rst_Dados!NR_ORDEM_COMPRA = Nr_Ordem_Compra
            Else
                Rst_Dados!NR_ORDEM_COMPRA = System.DBNull.Value
            End If
            ' Apostrophes are removed from the observations. DS_OBS is later extended by a
            ' string-built UPDATE that wraps appended text in quotes.
            Rst_Dados!DS_OBS = Replace(txt_OBS.Text, "'", "")
            Rst_Dados!NR_IND_PRES = ind_pres
            Rst_Dados.Update()
            ' After Update, the client cursor exposes the key the database generated for the new
            ' header. This CD_LANCAMENTO ties every item, tax call and observation update below to
            ' the header.
            Cd_Lancamento = Rst_Dados!CD_LANCAMENTO.Value
            Rst_Dados.Close()
            Rst_Dados = Nothing

            ' Holds the last CD_IMPORTACAO handled. Rows arrive ordered by CD_IMPORTACAO, so each
            ' source document forms one run. For example, imports 10, 10, 12 trigger the status
            ' and observation updates once for 10 and once for 12.
            Dim CD_Documento_Anterior As String = ""

            ' When the key read back is not numeric, the whole item and status block is skipped.
            ' The method still returns True with that value in Codigo_Pesquisado.
            If IsNumeric(Cd_Lancamento) Then
                Dim Rst_Auxiliar, Tb_Importar_Auxiliar As ADODB.Recordset
                Rst_Auxiliar = New ADODB.Recordset
                Tb_Importar_Auxiliar = New ADODB.Recordset
                Tb_Importar_Auxiliar.ActiveConnection = ConexaoBd.CnBanco
                Tb_Importar_Auxiliar.CursorLocation = CursorLocationEnum.adUseClient
                With Rst_Auxiliar
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient


                    ' Ordering by CD_IMPORTACAO and then CD_ITEM is required by the change test on
                    ' CD_Documento_Anterior. It also sets the order in which note item numbers are
                    ' assigned.
                    SQL = "SELECT CD_LANCAMENTO, CD_ITEM, CD_IMPORTACAO, CD_TIPO_DOCUMENTO, DS_MATERIAL, CD_MATERIAL, X_SERVICO FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE (CD_USUARIO = " & Codigo_Usuario & ") ORDER BY CD_IMPORTACAO, CD_ITEM"
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst_Auxiliar, SQL)
                    SQL = String.Empty

                    If .RecordCount > 0 Then
                        ' i is the item number on the note. It starts at 1 and grows only when a
                        ' service row is inserted, so items stay consecutive even when the staged
                        ' CD_ITEM values have gaps.
                        Dim i As Integer = 1
                        .MoveFirst()
                        Dim Cd_Natureza As String = ""
                        Dim Ds_Natureza As String = ""
                        ' The two-letter state at the end of the client label is compared with the
                        ' state shown on the main form. The result chooses between the material's
                        ' _DUF and _FUF nature columns.
                        Dim Uf_Empresa As String = Strings.Right(lbl_Cliente.Text, 2)
                        Dim Uf As String = frm_Principal.st_UF.Text
                        While Not .EOF
                            If Rst_Auxiliar!X_SERVICO = True Then
                                ' The CME code and description are looked up first on the staged
                                ' row itself, matched by material, import, item and user.
                                Cd_Natureza = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_CME", "TMP_IMPORTAR_LANCAMENTOS", "CD_MATERIAL = " & Rst_Auxiliar!CD_MATERIAL.Value & " AND CD_IMPORTACAO = " & !CD_IMPORTACAO.Value & " AND CD_ITEM = " & Rst_Auxiliar!CD_ITEM.Value & " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)
                                Ds_Natureza = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "DS_CME", "TMP_IMPORTAR_LANCAMENTOS", "CD_MATERIAL = " & Rst_Auxiliar!CD_MATERIAL.Value & " AND CD_IMPORTACAO = " & !CD_IMPORTACAO.Value & " AND CD_ITEM = " & Rst_Auxiliar!CD_ITEM.Value & " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)

                                ' A missing or non-numeric staged code falls back to the
                                ' material's defaults in SEL_MATERIAIS. A DBNull column there
                                ' becomes an empty string.
                                If Not IsNumeric(Cd_Natureza) Then
                                    With Tb_Importar_Auxiliar

                                        ' State 1 is adStateOpen. The auxiliary recordset is
                                        ' reused on every row, so it must be closed before it is
                                        ' reopened.
                                        If .State = 1 Then .Close()
                                        SQL = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF FROM DBO.SEL_MATERIAIS WHERE (CD_MATERIAL = " & Rst_Auxiliar!CD_MATERIAL.Value & ")"

                                        Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Tb_Importar_Auxiliar, SQL)
                                        SQL = String.Empty

                                        ' For example, a client label ending in "SP" with the main
                                        ' form showing "SP" takes CD_CME_DUF and DS_CME_DUF. "RJ"
                                        ' against "SP" takes the _FUF pair.
                                        If Uf_Empresa = Uf Then
                                            If Not IsDBNull(!CD_CME_DUF.Value) Then
                                                Cd_Natureza = !CD_CME_DUF.Value
                                            Else
                                                Cd_Natureza = ""
                                            End If
                                            If Not IsDBNull(!DS_CME_DUF.Value) Then
                                                Ds_Natureza = !DS_CME_DUF.Value
                                            Else
                                                Ds_Natureza = ""
                                            End If
                                        Else
                                            If Not IsDBNull(!CD_CME_FUF.Value) Then
                                                Cd_Natureza = !CD_CME_FUF.Value
                                            Else
                                                Cd_Natureza = ""
                                            End If
                                            If Not IsDBNull(!DS_CME_FUF.Value) Then
                                                Ds_Natureza = !DS_CME_FUF.Value
                                            Else
                                                Ds_Natureza = ""
                                            End If
                                        End If

                                        .Close()
                                    End With
                                End If

                                ' With still no numeric nature, the loop stops and the method
                                ' returns False. The header row and any items inserted for earlier
                                ' rows are not removed.
                                If Not IsNumeric(Cd_Natureza) Then
                                    MsgBox("Natureza do Estoque do Serviço: " & !DS_MATERIAL.Value & " não está Configurado no Cadastro de Serviços!" & vbNewLine & _
                                           "Favor Verificar Configurações.", vbExclamation, My.Application.Info.Title)
                                    .Close()
                                    Rst_Auxiliar = Nothing
                                    Gera_Nota_Venda_Servicos = False : Exit Function
                                End If
                            End If

                            ' Both branches reset the shared INSS, IRRF and CSLL rates to "0,00"
                            ' for every row. Rates left over from the previous row therefore never
                            ' reach this row's insert, whatever Get_Aliquota_Impostos assigns
                            ' next.
                            If IsNumeric(!CD_IMPORTACAO.Value) Then
                                Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS", "TMP_IMPORTAR_LANCAMENTOS", "CD_IMPORTACAO = " & !CD_IMPORTACAO.Value & " AND CD_ITEM = " & Rst_Auxiliar!CD_ITEM.Value & " AND CD_USUARIO = " & Codigo_Usuario, "", "", False)

                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"
                            Else
                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"
                            End If

                            'Verificar se Está Importando Serviço

                            If Rst_Auxiliar!X_SERVICO = True Then

                                ' This runs before the INSERT, which reads the shared
                                ' Aliquota_IRRF, Aliquota_INSS and Aliquota_CSLL fields as SQL
                                ' literals.
                                Call Get_Aliquota_Impostos(Cd_Natureza, Rst_Auxiliar!CD_MATERIAL.Value)

                                frm_Principal.st_Status.Text = "Aguarde... Gravando Serviços."
                                Application.DoEvents()
                                Dim Cmd_Servico As New ADODB.Command
                                Cmd_Servico.ActiveConnection = ConexaoBd.CnBanco
                                ' Copies the matching staged row into the note's service items.
                                ' The header key, item number i, user, nature and rates are
                                ' embedded as literals, and VL_TOTAL fills both VL_TOTAL and
                                ' VL_BASE_ISS. Rates go through CDbl and then have commas
                                ' replaced, so "5,5" becomes 5.5 and is written as 5.5 in the SQL.
                                ' The seller is the staged CD_VENDEDOR when it is above 0;
                                ' otherwise the ? parameter is used.
                                Cmd_Servico.CommandText = ("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_SERVICOS (CD_LANCAMENTO, " & _
                                                                                                          "CD_ITEM, " & _
                                                                                                          "CD_VENDEDOR, " & _
                                                                                                          "CD_SERVICO, " & _
                                                                                                          "CD_USUARIO, " & _
                                                                                                          "CD_USUARIOAT, " & _
                                                                                                          "CD_CME, " & _
                                                                                                          "DS_CME, " & _
                                                                                                          "NR_QUANTIDADE, " & _
                                                                                                          "VL_UNITARIO, " & _
                                                                                                          "VL_TOTAL, " & _
                                                                                                          "VL_BASE_ISS, " & _
                                                                                                          "AL_ISS,     " & _
                                                                                                          "AL_IRRF,     " & _
                                                                                                          "AL_INSS,     " & _
                                                                                                          "AL_CSLL,     " & _
                                                                                                          "DS_SERVICO, " & _
                                                                                                          "DS_UNIDADE, " & _
                                                                                                          "DS_INFO_ADICIONAL_NFE, " & _
                                                                                                          "PR_COMISSAO, " & _
                                                                                                          "DT_ATUALIZACAO, " & _
                                                                                                          "VL_CUSTO_OS, " & _
                                                                                                          "VL_DESCONTO_ITEM, " & _
                                                                                                          "PR_DESCONTO_ITEM) " & _
                                                                                                    "SELECT                                      " & Cd_Lancamento & ", " & _
                                                                                                           i & ", " & _
                                                                                                           "CASE WHEN CD_VENDEDOR > 0 THEN CD_VENDEDOR ELSE ? END, " & _
                                                                                                           "CD_MATERIAL, " & _
                                                                                                           Codigo_Usuario & ", " & _
                                                                                                           Codigo_Usuario & ", " & _
                                                                                                           Cd_Natureza & ", " & _
                                                                                                           "'" & Replace(Ds_Natureza, "'", "''") & "', " & _
                                                                                                           "NR_QUANTIDADE, " & _
                                                                                                           "VL_UNITARIO, " & _
                                                                                                           "VL_TOTAL, " & _
                                                                                                           "VL_TOTAL,    " & _
                                                                                                           "AL_ISS, " & _
                                                                                                           Replace(CDbl(Aliquota_IRRF), ",", ".") & ", " & _
                                                                                                           Replace(CDbl(Aliquota_INSS), ",", ".") & ", " & _
                                                                                                           Replace(CDbl(Aliquota_CSLL), ",", ".") & ", " & _
                                                                                                           "DS_MATERIAL, " & _
                                                                                                           "DS_UNIDADE, " & _
                                                                                                           "DS_OBS, " & _
                                                                                                           "PR_COMISSAO, " & _
                                                                                                           "GETDATE(),      " & _
                                                                                                           "VL_CUSTO_OS, " & _
                                                                                                           "VL_DESCONTO     , " & _
                                                                                                           "PR_DESCONTO     FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & Codigo_Usuario & " AND CD_ITEM = " & Rst_Auxiliar!CD_ITEM.Value & "")
                                ' The ? placeholder is bound as adBigInt from the seller text box.
                                ' CLng throws on non-numeric text, which sends control to the
                                ' Catch.
                                Cmd_Servico.Parameters.Append(Cmd_Servico.CreateParameter("CD_VENDEDOR", DataTypeEnum.adBigInt, ParameterDirectionEnum.adParamInput, , CLng(txt_Vendedor.Text)))
                                Cmd_Servico.Execute()
                                Cmd_Servico = Nothing


                                ' This is called while i still holds the number of the item just
                                ' inserted, so it works on that item of this note.
                                Lei_Transparencia_Servicos(Me, "", Cd_Lancamento, i)

                                ' Incremented before the tax procedure, which is why the next call
                                ' passes i - 1 to target the same item.
                                i += 1

                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Impostos."
                                Application.DoEvents()
                                ' The stored procedure receives the header key, the item just
                                ' written, the nature code and the material. It runs once per
                                ' inserted service item.
                                ConexaoBd.CnBanco.Execute("EXEC SP_CALCULA_IMPOSTOS_NOTAS_FATURAMENTO_SERVICOS " & Cd_Lancamento & ", " & (i - 1) & ", " & Cd_Natureza & ", " & Rst_Auxiliar!CD_MATERIAL.Value)

                            End If

                            If IsNumeric(!CD_IMPORTACAO.Value) Then
                                ' The field value is compared as text, so the update block runs
                                ' only when the run of rows moves to a new import document.
                                If CD_Documento_Anterior <> !CD_IMPORTACAO.Value.ToString Then
                                    CD_Documento_Anterior = !CD_IMPORTACAO.Value
                                    frm_Principal.st_Status.Text = "Atualizando Status da Ordem de Serviço."
                                    Application.DoEvents()
                                    ' The source service order is set to status 2. GravarMD5 then
                                    ' receives the same key condition and table as the UPDATE it
                                    ' follows.
                                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 2 WHERE CD_ORDEM = " & CD_Documento_Anterior)

                                    GravarMD5(String.Format("CD_ORDEM = {0}", CD_Documento_Anterior), "TBL_ORDEM_SERVICO", "")

                                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                                    Application.DoEvents()
                                    ' The document code is appended with a space on each side. For
                                    ' example, observations "ABC" followed by documents 10 and 12
                                    ' become "ABC 10  12 ".
                                    ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = DS_OBS + ' " & CD_Documento_Anterior & " ' WHERE CD_LANCAMENTO = " & Cd_Lancamento)
                                    GravarMD5(String.Format("CD_LANCAMENTO = {0}", Cd_Lancamento), "TBL_NOTAS_FATURAMENTO", "")
                                End If
                            End If


                            ' Keeps the form and status bar responsive during long imports. Each
                            ' loop step also refreshes the status text.
                            Application.DoEvents()
                            .MoveNext()

                        End While

                    End If

                    .Close()
                End With

                Rst_Auxiliar = Nothing
                Tb_Importar_Auxiliar = Nothing

                Dim Rst As New ADODB.Recordset

                frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Orçamento Vinculado."
                Application.DoEvents()
                With Rst
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' The first pass finds quotes whose CD_ORDEM_SERVICO equals the code in
                    ' lbl_Cod and sets each of them to status 2.
                    SQL = "SELECT CD_ORDEM_SERVICO, CD_ORCAMENTO FROM DBO.TBL_ORCAMENTOS WHERE (CD_ORDEM_SERVICO = " & lbl_Cod.Text & ")"

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst, SQL)
                    SQL = String.Empty

                    If .RecordCount > 0 Then
                        While Not .EOF

                            If IsNumeric(!CD_ORDEM_SERVICO.Value) Then
                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Orçamento [" & !CD_ORCAMENTO.Value & "] Vinculado."
                                Application.DoEvents()
                                ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 2 WHERE CD_ORCAMENTO = " & !CD_ORCAMENTO.Value)
                                GravarMD5(String.Format("CD_ORCAMENTO = {0}", Rst!CD_ORCAMENTO.Value), "TBL_ORCAMENTOS", "")
                            End If

                            .MoveNext()

                        End While
                    End If

                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Orçamento Vinculado."
                    Application.DoEvents()
                    ' The same recordset is reused for the second query, so it is closed first if
                    ' it is still open.
                    If .State = 1 Then .Close()
                    ' The second pass goes the other way: it reads the service order with this
                    ' code and marks the quote it references, if any.
                    SQL = "SELECT CD_ORDEM, CD_ORCAMENTO FROM DBO.TBL_ORDEM_SERVICO WHERE (CD_ORDEM = " & lbl_Cod.Text & ")"

                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rst, SQL)
                    SQL = String.Empty

                    ' AndAlso keeps CD_ORCAMENTO from being read when the query returned no row.
                    ' Only the first returned row is considered.
                    If .RecordCount > 0 AndAlso IsNumeric(!CD_ORCAMENTO.Value) Then

                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Status do Orçamento [" & !CD_ORCAMENTO.Value & "] Vinculado."
                        Application.DoEvents()
                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 2 WHERE CD_ORCAMENTO = " & !CD_ORCAMENTO.Value)

                        GravarMD5(String.Format("CD_ORCAMENTO = {0}", Rst!CD_ORCAMENTO.Value), "TBL_ORCAMENTOS", "")
                    End If

                    .Close()
                End With

                Rst = Nothing

            End If

            ' The caller reads the new note's key from Codigo_Pesquisado. It is 0 only on the
            ' early exit for no staged services.
            Codigo_Pesquisado = Cd_Lancamento
            Gera_Nota_Venda_Servicos = True : Exit Function

        Catch Ex As Exception
            ' Error text and the method name go to Trata_Erros with the form name. The function
            ' then falls through and returns False.
            Call Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Function

End Class
