' Handles the billing-invoice form's lifecycle and toolbar. Each toolbar click sends a simulated
' key press through SendKeys, so a click takes the same path as the matching shortcut key. Load
' sets up the tab order, permissions and images. It then binds the two ADODB recordsets to the
' shared connection, copies several configuration datasets into form-level flags, resolves the
' branch CNPJ and NFS-e city code, decides whether btn_Nota is visible, and finally calls Novo(0).
' Shown runs after Load: it closes the form when the branch has no active invoice series, and
' otherwise may locate a record or start automatic billing depending on frm_Nome.
Imports System.ComponentModel


Imports ADODB
Imports System.Data.OleDb
Imports System.Security.Cryptography.Pkcs
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Pkcs.SignerInfo
Imports System.Data.SqlClient
Imports prj_PDV.frm_Notas_Faturamento.itemTabela
Imports System.Web
Imports nMivorio.TabOrder
Imports System.Linq
Imports System.Data

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Wraps the key name returned by Busca_Descricao_Tecla for Cd_Editar in braces, which is
    ''' SendKeys syntax for a named key, so the edit runs through the form's keyboard handling.
    ''' </summary>
    Private Sub btn_Editar_Click(sender As Object, e As EventArgs) Handles btn_Editar.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Editar) & "}")


        Catch ex As Exception

            ' Reports the message together with the current method name, found by reflection, and
            ' the form name to Trata_Erros; the exception is not rethrown, so the click simply
            ' ends.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try


    End Sub

    ''' <summary>
    ''' Same key-forwarding pattern, using the delete action code Cd_Excluir.
    ''' </summary>
    Private Sub btn_Excluir_Click(sender As Object, e As EventArgs) Handles btn_Excluir.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Excluir) & "}")


        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click

        Try

            ' frm_Chamou is set before the key is sent, so any code reading it during the search
            ' sees this form's name.
            frm_Chamou = Me.Name
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Pesquisar) & "}")


        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Forwards the save shortcut (Cd_Salvar); validation and persistence happen wherever that key
    ''' is handled.
    ''' </summary>
    Private Sub btn_Salvar_Click(sender As Object, e As EventArgs) Handles btn_Salvar.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Salvar) & "}")

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Forwards the cancel shortcut (Cd_Cancelar).
    ''' </summary>
    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Cancelar) & "}")

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Forwards the help shortcut (Cd_Ajuda).
    ''' </summary>
    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Ajuda) & "}")

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Forwards the Cd_InfoTab shortcut; the button name and the action code differ, so look up
    ''' Cd_InfoTab when changing it.
    ''' </summary>
    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_InfoTab) & "}")

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Forwards the exit shortcut (Cd_Sair) instead of closing the form directly.
    ''' </summary>
    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click

        Try

            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub frm_Notas_Faturamento_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Try

            ' Reset on every showing so a previous quick-billing run cannot leave automatic
            ' billing switched on.
            X_Faturar_Automaticamente = False
            ' Counts active series rows for the current company and branch; any count of zero or
            ' less means the form cannot issue invoices.
            If Busca_Count("TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial & " AND X_ATIVO = 1") <= 0 Then

                MsgBox("Nenhuma Série de Nota Fiscal esta Vinculada para a Filial Atual.", vbExclamation + vbOKOnly, My.Application.Info.Title)
                ' Disposing the form and leaving immediately keeps the code below from running
                ' against a disposed form.
                Me.Dispose()
                Exit Sub

            End If

            ' frm_Nome tells how the form was opened; any value other than the two cases leaves
            ' the form in the blank state prepared by Load.
            Select Case frm_Nome

                Case "CHAMOU_CADASTRO", "CHAMOU_CADASTRO_RAPIDO"

                    ' Only a positive Codigo_Pesquisado is loaded; zero or a negative value skips
                    ' Localizar.
                    If Codigo_Pesquisado > 0 Then

                        Call Localizar()

                    End If

                    If frm_Nome = "CHAMOU_CADASTRO_RAPIDO" Then

                        ' The flag is set before Documento_NFE so that call can read it and run
                        ' without user prompts tied to manual billing.
                        X_Faturar_Automaticamente = True
                        Documento_NFE()

                    End If

            End Select

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub frm_Notas_Faturamento_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Created before the Try, so a failure inside SetTabOrder is still reported by the Catch
        ' below.
        Dim Tab As New TabOrderManager(Me)

        Try

            Tab.SetTabOrder(TabOrderManager.TabScheme.AcrossFirst)

            ' Applies the user's permissions from TbPermissoes to this form's controls before
            ' anything else is configured.
            Call Get_Permissao_Usuario(TbPermissoes, Me)

            Call Dicas_BarraMenu(Me, bar_Menu)

            Call Carrega_Imagens()

            Call Carrega_Configuracoes_Formulario(Me)

            Call Cria_TxtFoco(Me)

            ' Both recordsets use the shared connection with client-side cursors; this must happen
            ' before Novo(0) or any query opens them.
            TbNotaFaturamento.ActiveConnection = ConexaoBd.CnBanco
            TbNotaFaturamento.CursorLocation = CursorLocationEnum.adUseClient

            TbNotaFaturamento_Total.ActiveConnection = ConexaoBd.CnBanco
            TbNotaFaturamento_Total.CursorLocation = CursorLocationEnum.adUseClient

            Dim ds_Configuracoes_Faturamento As New DataSet

            ds_Configuracoes_Faturamento = Get_Configuracoes_Faturamento()
            ' Both the table and the row are checked; when either is missing, every flag below
            ' keeps whatever value it already had.
            If ds_Configuracoes_Faturamento.Tables.Count > 0 Then
                If ds_Configuracoes_Faturamento.Tables(0).Rows.Count > 0 Then


                    ' CBool on the text accepts "True"/"False" or numeric text such as "1"/"0"; a
                    ' NULL column becomes "" and CBool raises, which jumps to the Catch and skips
                    ' the rest of Load.
                    X_Solicita_MSG_Cancelamento = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_SOLICITA_MENSAGEM_CANCELAMENTO_NF").ToString)
                    X_Ajustar_Data_Hora_Saida = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_AJUSTAR_DATA_HORA_SAIDA_AUTOMATICAMENTE").ToString)
                    X_Validar_Melhor_Forma_Pagamento = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_VALIDAR_MELHOR_DIA_FORMA_PAGAMENTO").ToString)
                    X_Detalhar_Custos_Automatico = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_DETALHAR_CUSTOS_AUTOMATICAMENTE").ToString)
                    X_Gerar_MSG_Simples_Nacional_Automatico = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_GERAR_MENSAGEM_SIMPLES_NACIONAL_AUTOMATICO").ToString)
                    X_Gerar_Codigo_Nome_Obs_NF = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_GERAR_CODIGO_NOME_CLIENTE_OBS_NF").ToString)
                    X_Transportador_Obrigatorio = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_OBRIGATORIO_TRANSPORTADOR").ToString)
                    X_Veiculo_Obrigatorio = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_OBRIGATORIO_VEICULO").ToString)
                    X_Validar_Credito_Pedido_Importado = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_VALIDAR_CREDITO_PEDIDO_IMPORTADO").ToString)

                    If Not IsDBNull(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("DS_MARCA").ToString) Then
                        Desc_Marca = ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("DS_MARCA").ToString
                    End If

                    If Not IsDBNull(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("DS_ESPECIE").ToString) Then
                        Desc_Especie = ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("DS_ESPECIE").ToString
                    End If

                    X_Alertar_Volume_Nota_Esta_Zerado = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_ALERTAR_VOLUME_NOTA_ESTA_ZERADO").ToString)
                    X_Deduzir_Desconto_Financeiro = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_DEDUZIR_PR_DESCONTO_FINANCEIRO").ToString)
                    ' The default series is placed in the textbox even when it is not numeric;
                    ' only a numeric value is also stored in Nr_Serie_Padrao_NF.
                    txt_SerieNF.Text = ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("CD_SERIE_PADRAO_NF").ToString

                    If IsNumeric(txt_SerieNF.Text) Then
                        Nr_Serie_Padrao_NF = txt_SerieNF.Text
                    End If

                    X_Validar_Pendencia_Financeira_Pedido_Importado = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_VALIDAR_PENDENCIA_FINANCEIRA_PEDIDO_IMPORTADO").ToString)
                    ' CLng raises on empty or non-numeric text, with the same effect as the CBool
                    ' conversions above.
                    Nr_Dias_Verificar_Ultima_Venda = CLng(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("NR_DIAS_AVISO_ULTIMA_VENDA").ToString)
                    X_Revalidar_Bloquear_Vendas_Prazo = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_REVALIDAR_BLOQUEAR_VENDAS_PRAZO").ToString)
                    X_Reprocessar_IRRF_NF = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_REPROCESSAR_IRRF_NF").ToString)
                    X_Revalidar_Frete_Outros_Origem = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_REVALIDAR_FRETE_OUTROS_ORIGEM").ToString)
                    X_Gera_PDF_DANFE_Tabela_Auxiliar = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_GERA_PDF_DANFE_TABELA_AUXILIAR").ToString)
                    X_Gera_Regra_OBS_Emissao_Entrada = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_GERA_REGRA_OBS_EMISSAO_ENTRADA").ToString)
                    X_Validar_Pendencia_Financeira_Orcamento_Importado = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_VALIDAR_PENDENCIA_FINANCEIRA_ORCAMENTO_IMPORTADO").ToString)
                    X_Validar_Credito_Orcamento_Importado = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_VALIDAR_CREDITO_ORCAMENTO_IMPORTADO").ToString)

                    ' Read as an integer code and kept for later use.
                    Nr_Ind_Pres = CInt(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("NR_IND_PRES").ToString)
                    X_Utiliza_Destino_Operacao = CBool(ds_Configuracoes_Faturamento.Tables(0).Rows(0).Item("X_UTILIZA_DESTINO_OPERACAO").ToString)

                End If
            End If

            Dim ds_Configuracoes_Filial As New DataSet

            ds_Configuracoes_Filial = Get_Configuracoes_Filial()
            If ds_Configuracoes_Filial.Tables.Count > 0 Then
                If ds_Configuracoes_Filial.Tables(0).Rows.Count > 0 Then

                    ' Only the cost-appraisal regime is taken from the branch settings; it
                    ' controls btn_Custos below.
                    Nr_Regime_Apuracao_Custo = CInt(ds_Configuracoes_Filial.Tables(0).Rows(0).Item("NR_REGIME_APURACAO_CUSTOS").ToString)

                End If
            End If

            Dim ds_Configuracoes_Impostos As New DataSet

            ds_Configuracoes_Impostos = Get_Configuracoes_Impostos()
            If ds_Configuracoes_Impostos.Tables.Count > 0 Then
                If ds_Configuracoes_Impostos.Tables(0).Rows.Count > 0 Then

                    Nr_Tributacao = CInt(ds_Configuracoes_Impostos.Tables(0).Rows(0).Item("CD_TRIBUTACAO").ToString)
                    ' Kept as text; the check below makes sure later numeric use always gets a
                    ' number.
                    Pr_Credito_Simples_Nacional = CStr(ds_Configuracoes_Impostos.Tables(0).Rows(0).Item("PR_CREDITO_SIMPLES_NACIONAL").ToString)

                End If
            End If

            ' A non-numeric rate, including the empty value left when no tax row exists, falls
            ' back to "0".
            If Not IsNumeric(Pr_Credito_Simples_Nacional) Then
                Pr_Credito_Simples_Nacional = "0"
            End If

            ' Cost detailing is unavailable for regimes 0 and 2; every other value leaves
            ' btn_Custos as the designer set it.
            If Nr_Regime_Apuracao_Custo = 0 Or Nr_Regime_Apuracao_Custo = 2 Then
                btn_Custos.Enabled = False
            End If

            Dim ds_Configuracoes_Padrao As New DataSet

            ds_Configuracoes_Padrao = Get_Configuracoes_Padrao_Sistema()
            If ds_Configuracoes_Padrao.Tables.Count > 0 Then
                If ds_Configuracoes_Padrao.Tables(0).Rows.Count > 0 Then

                    ' System-wide defaults follow; like the other blocks, they are applied only
                    ' when a row is returned.
                    X_Imprimir_Boleto_Faturamento_Rapido = CBool(ds_Configuracoes_Padrao.Tables(0).Rows(0).Item("X_IMPRIMIR_BOLETO_GERAR_DANFE").ToString)
                    X_Enviar_Email_Notas_Faturamento = CBool(ds_Configuracoes_Padrao.Tables(0).Rows(0).Item("X_ENVIAR_EMAIL_NOTAS_FATURAMENTO").ToString)
                    X_Gravar_Serie_ao_Digitar = CBool(ds_Configuracoes_Padrao.Tables(0).Rows(0).Item("X_GRAVAR_SERIE_AO_DIGITAR").ToString)
                    X_Envio_Email_Automatico = CBool(ds_Configuracoes_Padrao.Tables(0).Rows(0).Item("X_ENVIAR_EMAIL_NOTAS_FATURAMENTO").ToString)
                    X_Bloquear_Lcto_Dias_Venda_Vencido = CBool(ds_Configuracoes_Padrao.Tables(0).Rows(0).Item("X_BLOQUEAR_LCTO_DIAS_VENDA_VENCIDO").ToString)

                End If
            End If

            Dim ds_Configuracoes_Usuario As New DataSet

            ds_Configuracoes_Usuario = Get_Configuracoes_Usuario()
            If ds_Configuracoes_Usuario.Tables.Count > 0 Then
                If ds_Configuracoes_Usuario.Tables(0).Rows.Count > 0 Then
                    ' Per-user settings override nothing above; they only fill their own flags.
                    X_Exibir_Pendecia_Financeira = CBool(ds_Configuracoes_Usuario.Tables(0).Rows(0).Item("X_EXIBIR_PENDENCIAS_FINANCEIRAS_LANCAMENTO").ToString)
                    X_Conferencia_Produto = CBool(ds_Configuracoes_Usuario.Tables(0).Rows(0).Item("X_CONFERENCIA_PRODUTOS_NF_VENDA").ToString)
                    X_Zerar_Itens_Entrega = CBool(ds_Configuracoes_Usuario.Tables(0).Rows(0).Item("X_PERMITIR_ZERAR_ITENS_ENTREGA_NF").ToString)
                    X_Permitir_Alterar_Desconto_Orcamento = CBool(ds_Configuracoes_Usuario.Tables(0).Rows(0).Item("X_PERMITIR_ALTERAR_DESCONTO_ORCAMENTO_NF").ToString)
                    X_Permitir_Copiar_NF_Venda = CBool(ds_Configuracoes_Usuario.Tables(0).Rows(0).Item("X_PERMITIR_COPIAR_NF_VENDA").ToString)
                    ' Stored as raw text, with no numeric check at this point.
                    Pr_Maximo_Desconto_Usuario = ds_Configuracoes_Usuario.Tables(0).Rows(0).Item("PR_MAXIMO_DESCONTO_SAIDAS").ToString
                    X_Solicitar_Baixa_Adiantamento_NFV = CBool(ds_Configuracoes_Usuario.Tables(0).Rows(0).Item("X_SOLICITAR_BAIXA_ADIANTAMENTO_NFV").ToString)
                End If
            End If

            ' The combo and its panel are switched together, so the destination field is never
            ' enabled while hidden.
            If X_Utiliza_Destino_Operacao Then
                cmb_Nr_Destino_Operacao.Enabled = True
                Pnl_Destino_Operacao.Visible = True
            Else
                cmb_Nr_Destino_Operacao.Enabled = False
                Pnl_Destino_Operacao.Visible = False
            End If

            ' Cleared after the settings are loaded so that loading values does not count as a
            ' user change.
            X_Alterou_Valores = False

            ' The button stays visible only for user code 0; any other logged-in user cannot see
            ' it.
            If Codigo_Usuario <> 0 Then
                btn_Gerar_Financeiro.Visible = False
            End If

            ' DoEvents lets the status bar repaint before the blocking lookup runs.
            frm_Principal.st_Status.Text = "Aguarde... Carregando CNPJ Filial."
            Application.DoEvents()

            ' Busca_Campo_Tabela takes the caller's method and form names, then the column, the
            ' source and the filter; the three Replace calls strip the mask, so
            ' "11.222.333/0001-44" becomes "11222333000144".
            Nr_CNPJ_Filial = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CPFCNPJ", "SEL_EMPRESAS_FILIAIS", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "", "", False)
            Nr_CNPJ_Filial = Replace(Nr_CNPJ_Filial, ".", "")
            Nr_CNPJ_Filial = Replace(Nr_CNPJ_Filial, "/", "")
            Nr_CNPJ_Filial = Replace(Nr_CNPJ_Filial, "-", "")
            Nr_CNPJ_Filial = Trim(Nr_CNPJ_Filial)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Cidade NFS-e."
            Application.DoEvents()

            ' The NFS-e city code for the current branch, read as returned and with no formatting
            ' applied.
            Cod_Cidade_NFSe = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_CODIGO_NFSE", "SEL_NFSE_CONFIGURACOES", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)

            ' Company settings load before branch settings, and both load before the ICMS
            ' destination group lookup.
            Call Carrega_Configuracoes_Empresa()
            Call Carrega_Configuracoes_Filial()
            Call Get_Grupo_Tributacao_ICMS_Destinatario()

            frm_Principal.st_Status.Text = "Aguarde... Validando Perfil Requisitos PAF-ECF."
            frm_Principal.lbl_Produto.Text = "Aguarde... Validando Perfil Requisitos PAF-ECF."
            Application.DoEvents()

            ' The listed states hide btn_Nota outright; any other state decides by comparing the
            ' printer's last Reduction Z with its coupon records.
            Select Case frm_Principal.st_UF.Text

                Case "DF"

                    btn_Nota.Visible = False

                Case "MA"

                    btn_Nota.Visible = False

                Case "SC"

                    btn_Nota.Visible = False

                Case "MS", "GO", "TO"

                    btn_Nota.Visible = False

                Case "RJ"

                    btn_Nota.Visible = False

                Case Else

                    Dim Dt_Ultima_Reducao_Z As Date = Nothing
                    Dim Ds_Ultima_Reducao_Z As String = String.Empty

                    ' TOP 1 with ORDER BY DESC, passed inside the column and filter arguments,
                    ' returns the latest movement date; an empty result hides btn_Nota.
                    Ds_Ultima_Reducao_Z = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "TOP 1 DT_MOVIMENTO", "TBL_PDV_REDUCAO_Z", "CD_IMPRESSORA = " & Cd_Impressora & " AND CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & " ORDER BY DT_MOVIMENTO DESC", "", "", False)
                    If Trim(Ds_Ultima_Reducao_Z) <> "" Then

                        ' Convert.ToDateTime parses using the current culture; text it cannot
                        ' parse raises and ends Load through the Catch.
                        Dt_Ultima_Reducao_Z = Convert.ToDateTime(Ds_Ultima_Reducao_Z)

                        ' Somo mais 1 dia da Data da Última Reduçao Z, para verificar a Próxima Venda, seja menor que esta data.

                        Dt_Ultima_Reducao_Z = Dt_Ultima_Reducao_Z.AddDays(1)

                        Dim Dt_Ultima_Venda As Date = Nothing
                        Dim Ds_Ultima_Venda As String = String.Empty

                        Ds_Ultima_Venda = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "TOP 1 DT_MOVIMENTO", "TBL_PDV_REDUCAO_Z", "CD_IMPRESSORA = " & Cd_Impressora & " AND CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & " ORDER BY DT_MOVIMENTO DESC", "", "", False)
                        ' An empty result again hides btn_Nota.
                        If Trim(Ds_Ultima_Venda) <> "" Then

                            Dt_Ultima_Venda = Convert.ToDateTime(Ds_Ultima_Venda)

                            ' Counts the printer's coupons whose date part, via CONVERT style 120
                            ' (yyyy-MM-dd), equals the day after the last Reduction Z.
                            Dim Qt_Registros As String = Busca_Count("TBL_PDV", "CD_IMPRESSORA = " & Cd_Impressora & " AND CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa & " AND CONVERT(VARCHAR(10), DT_CUPOM_FISCAL, 120) = '" & Format(Dt_Ultima_Reducao_Z, "yyyy-MM-dd") & "'")
                            Dim Ds_Ultima_Venda_Formatada As String = String.Empty
                            Dim Ds_Ultima_Reducao_Z_Formatada As String = String.Empty

                            If Not IsDate(Dt_Ultima_Venda) Then
                                Dt_Ultima_Venda = CDate("01/01/1900")
                            End If
                            ' Both dates are formatted as dd/MM/yyyy; the reduction date is parsed
                            ' back with CDate, which gives that day at midnight.
                            Ds_Ultima_Venda_Formatada = Format(Dt_Ultima_Venda, "dd/MM/yyyy")

                            Ds_Ultima_Reducao_Z_Formatada = Format(Dt_Ultima_Reducao_Z, "dd/MM/yyyy")
                            ' btn_Nota is shown only when the last sale date differs from the day
                            ' after the reduction and no coupon exists on that day; otherwise it
                            ' is hidden.
                            If Dt_Ultima_Venda <> CDate(Ds_Ultima_Reducao_Z_Formatada) And Qt_Registros = "0" Then
                                btn_Nota.Visible = True
                            Else
                                btn_Nota.Visible = False
                            End If

                        Else
                            btn_Nota.Visible = False
                        End If

                    Else
                        btn_Nota.Visible = False
                    End If

            End Select

            ' Runs after all settings are read, so the blank record it prepares can use the loaded
            ' defaults.
            Call Novo(0)

            ' A numeric default series is validated by calling the Validating handler directly
            ' with a fresh CancelEventArgs; its Cancel result is not checked here.
            If IsNumeric(txt_SerieNF.Text) Then
                Dim z As New CancelEventArgs
                txt_SerieNF_Validating(Me, z)
            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Shows the hint text for the client code field through the shared focus helper; the 1 must
    ''' match the one passed to SemFocus.
    ''' </summary>
    Private Sub txt_Cliente_GotFocus(sender As Object, e As EventArgs) Handles txt_Cliente.GotFocus

        ComFocus(txt_Cliente, "Código do Cliente.", 1)

    End Sub

    Private Sub txt_Cliente_LostFocus(sender As Object, e As EventArgs) Handles txt_Cliente.LostFocus

        SemFocus(txt_Cliente, 1)

    End Sub

    Private Sub txt_Cliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Cliente.KeyPress

        ' Letras decides which typed characters reach the field and may replace the KeyChar.
        e.KeyChar = Letras(e.KeyChar)

    End Sub

    Private Sub txt_Cliente_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Cliente.KeyDown

        Try

            ' The search key opens the client lookup as if its button were clicked; the
            ' KeyEventArgs is passed on as plain EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then

                btn_Cliente_Click(sender, e)

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub


End Class
