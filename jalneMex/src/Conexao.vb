''' <summary>
''' Carries a session context and a set of host controls into this program. A caller fills the
''' public fields and then calls Conectar. Conectar copies each value into the matching Variaveis
''' member, writes the user, period and UF texts onto frm_Principal's status labels, stores the
''' server date and time, and calls Carrega_Teclas_Usuario. When asked to, it then opens one MDI
''' child form, chosen by Tag_Exportacao, inside frm_Pai_Principal. Fields are read only while
''' Conectar runs, so later changes reach Variaveis only after another call, and any failure goes to
''' Trata_Erros instead of propagating.
''' </summary>
Public Class Conexao

    ''' <summary>
    ''' Each connection object is created with the Conexao instance and is not opened here; Conectar
    ''' hands the CnBanco_Principal and CnBanco_Log_Principal references to Variaveis, so both sides
    ''' then work on the same connection objects.
    ''' </summary>
    Public CnBanco_Principal As New ADODB.Connection
    Public CnBanco_PedidosWeb As New ADODB.Connection
    Public CnBanco_Log_Principal As New ADODB.Connection

    ''' <summary>
    ''' These Long codes are copied as they are, but the user code is later narrowed with CInt, so a
    ''' value above the Int32 range, such as 3000000000, fails there and sends Conectar into its
    ''' error handler before Carrega_Teclas_Usuario runs.
    ''' </summary>
    Public Codigo_Usuario_Principal As Long
    Public Codigo_Empresa_Principal As Long
    Public Codigo_Filial_Principal As Long
    Public Codigo_Empresa_Mivorio_Tributario_Principal As Long

    Public Dt_Incio As String
    Public Dt_Fim As String
    Public Ds_Usuario As String
    Public Ds_Periodo As String
    Public Ds_UF As String


    ''' <summary>
    ''' Decides which form Conectar opens, and only when X_Abrir_Tela is True; it is compared
    ''' against the Case strings in Conectar.
    ''' </summary>
    Public Tag_Exportacao As String

    ''' <summary>
    ''' Copied to Variaveis.frm_Pai and also used directly as the MDI parent of whichever form
    ''' Conectar opens.
    ''' </summary>
    Public frm_Pai_Principal As Form

    Public ErrorProvider_Principal As ErrorProvider
    Public ProgressBar_Principal As ProgressBar
    Public img_Menus_Principal As ImageList
    Public st_Status_Principal As ToolStripStatusLabel

    Public Loading_Principal As MRG.Controls.UI.LoadingCircleToolStripMenuItem

    Public sta_Menu_Principal As New StatusStrip
    Public Menu_Principal As New MenuStrip
    Public Menu_Suspenso_Principal As New ToolStrip

    Public Ds_Endereco_WebService_Principal As String
    Public frm_Chamou_Principal As String
    Public User_DB_Principal As String
    Public Senha_DB_Principal As String
    Public Ds_Server_Name_Principal As String
    Public Ds_Database_Name_Principal As String
    Public X_Database_Log_Principal As Boolean
    ''' <summary>
    ''' These fields have initializers, so a caller that never sets them still passes these starting
    ''' values on to Variaveis; Proxy_Principal has no initializer and is copied as Nothing unless
    ''' the caller assigns it.
    ''' </summary>
    Public Ds_Nome_Certificado_Principal As String = ""
    Public X_Permissoes_Usuario_por_Filial_Principal As Boolean = False
    Public Cod_Grupo_Usuario_Principal As String = ""

    Public X_Faturar_Automaticamente_Principal As Boolean = False
    Public X_Imprimir_Boleto_Faturamento_Rapido_Principal As Boolean = False
    Public Ds_Impressora_Padrao_Principal As String = ""
    Public Proxy_Principal As System.Net.WebProxy
    Public X_Adiciona_Forma_Pagamento_Parcela_XML_NFSE_Principal As Boolean = False
    Public DistribuirCentroCustoPlanoContasGerencial As Boolean = False

    Public Ds_Nome_Arquivo_Principal As String
    Public Ds_Caminho_Arquivo_Principal As String
    Public Dt_Inventario_Principal As String
    Public Dt_Inicial_Principal As String
    Public Dt_Final_Principal As String
    Public Codigo_Impressora_Principal As String
    Public X_PDV_Principal As Boolean

    ''' <summary>
    ''' With the default X_Abrir_Tela = True every copy step runs and then a form may open; passing
    ''' False performs the same copies, status texts and key loading but skips the form selection
    ''' entirely.
    ''' </summary>
    Public Sub Conectar(Optional ByVal X_Abrir_Tela As Boolean = True)
        Try

            'CnBanco
            Variaveis.CnBanco = Me.CnBanco_Principal

            'CnBanco_Log
            Variaveis.CnBanco_Log = Me.CnBanco_Log_Principal

            'Codigo_Usuário
            Variaveis.Codigo_Usuario = Me.Codigo_Usuario_Principal

            'Codigo_Empresa
            Variaveis.Codigo_Empresa = Me.Codigo_Empresa_Principal

            'Codigo_Filial
            Variaveis.Codigo_Filial = Me.Codigo_Filial_Principal

            'Codigo_Empresa_Mivorio_Tributario
            Variaveis.Codigo_Empresa_Mivorio_Tributario = Me.Codigo_Empresa_Mivorio_Tributario_Principal

            'img_Menus
            Variaveis.img_Menus = Me.img_Menus_Principal

            'ErrorProvider
            Variaveis.ErrorProvider = Me.ErrorProvider_Principal

            'st_Status
            Variaveis.st_Status = Me.st_Status_Principal

            'st_Usuário
            frm_Principal.st_Usuario.Text = Ds_Usuario

            'st_Período
            frm_Principal.st_Periodo.Text = Ds_Periodo

            'st_UF
            frm_Principal.st_UF.Text = Ds_UF

            'Loading
            Variaveis.Loading = Me.Loading_Principal

            'sta_Menu
            Variaveis.sta_Menu = Me.sta_Menu_Principal

            'Menu
            Variaveis.Menu = Me.Menu_Principal

            'Menu_Suspenso
            Variaveis.Menu_Suspenso = Me.Menu_Suspenso_Principal

            'frm_Pai
            Variaveis.frm_Pai = Me.frm_Pai_Principal

            'ProgressBar
            Variaveis.ProgressBar = Me.ProgressBar_Principal

            'Ds_Endereco_WebService
            Variaveis.Ds_Endereco_WebService = Me.Ds_Endereco_WebService_Principal

            'User_DB
            Variaveis.User_DB = Me.User_DB_Principal

            'Senha_DB
            Variaveis.Senha_DB = Me.Senha_DB_Principal

            'Ds_Server_Name
            Variaveis.Ds_Server_Name = Me.Ds_Server_Name_Principal

            'Ds_Database_Name
            Variaveis.Ds_Database_Name = Me.Ds_Database_Name_Principal

            'frm_Chamou
            Variaveis.frm_Chamou = Me.frm_Chamou_Principal

            'X_Log_Database
            Variaveis.X_Database_Log = Me.X_Database_Log_Principal

            'Ds_Nome_Certificado_Principal
            Variaveis.Ds_Nome_Certificado = Me.Ds_Nome_Certificado_Principal

            ' Like the assignments above, this copies the value as it stands at call time, so a
            ' caller must set the field before calling Conectar for the change to be seen through
            ' Variaveis.
            Variaveis.X_Permissoes_Usuario_por_Filial = Me.X_Permissoes_Usuario_por_Filial_Principal

            Variaveis.Cod_Grupo_Usuario = Me.Cod_Grupo_Usuario_Principal

            Variaveis.X_Faturar_Automaticamente = Me.X_Faturar_Automaticamente_Principal
            Variaveis.X_Imprimir_Boleto_Faturamento_Rapido = Me.X_Imprimir_Boleto_Faturamento_Rapido_Principal

            Variaveis.Ds_Impressora_Padrao = Me.Ds_Impressora_Padrao_Principal

            ' Only the proxy reference is copied, so Variaveis.Proxy and Proxy_Principal point to
            ' the same WebProxy object afterwards.
            Variaveis.Proxy = Me.Proxy_Principal

            Variaveis.X_Adiciona_Forma_Pagamento_Parcela_XML_NFSE = Me.X_Adiciona_Forma_Pagamento_Parcela_XML_NFSE_Principal

            Variaveis.X_DistribuirCentroCustoPlanoContasGerencial = Me.DistribuirCentroCustoPlanoContasGerencial

            ' Runs after all the context values above are in place; if this call throws, the PDV
            ' block, the key loading and the form opening below are all skipped and only the error
            ' handler runs.
            Variaveis.Dt_Servidor = CStr(Funcoes.Busca_DataHora_Servidor(1))

            ' PDV values are copied only when X_PDV_Principal is True; otherwise the PDV flag and
            ' values in Variaveis are cleared.
            If Me.X_PDV_Principal = True Then
                Variaveis.Ds_Nome_Arquivo = Me.Ds_Nome_Arquivo_Principal
                Variaveis.Ds_Caminho_Arquivo = Me.Ds_Caminho_Arquivo_Principal
                Variaveis.Dt_Inventario = Me.Dt_Inventario_Principal
                Variaveis.Dt_Inicial = Me.Dt_Inicial_Principal
                Variaveis.Dt_Final = Me.Dt_Final_Principal
                Variaveis.Codigo_Impressora = Me.Codigo_Impressora_Principal
                Variaveis.X_PDV = Me.X_PDV_Principal
            Else
                ' Clearing is needed because Variaveis keeps whatever an earlier Conectar call
                ' stored; without it, file names, dates and the printer code from a previous PDV
                ' call would remain after a non-PDV call.
                Variaveis.Ds_Nome_Arquivo = Nothing
                Variaveis.Ds_Caminho_Arquivo = Nothing
                Variaveis.Dt_Inventario = Nothing
                Variaveis.Dt_Inicial = Nothing
                Variaveis.Dt_Final = Nothing
                Variaveis.Codigo_Impressora = Nothing
                Variaveis.X_PDV = False
            End If

            ' Runs after Variaveis.Codigo_Usuario has been assigned, so it receives the user code
            ' just copied from this object, narrowed to Integer.
            Carrega_Teclas_Usuario(CInt(Variaveis.Codigo_Usuario))


            If X_Abrir_Tela = True Then

                ' No Case Else exists, so a tag that matches none of these strings, including
                ' Nothing, opens no form while everything above has still been applied.
                Select Case Tag_Exportacao
                    Case "frm_Importar_Extrato_Bancario"
                        CentraMDIFilho(frm_Pai_Principal, frm_Importar_Extrato_Bancario, 2)

                    Case "frm_Importar_Sitef"
                        CentraMDIFilho(frm_Pai_Principal, frm_Importar_SITEF, 2)

                    Case "frm_Exportar_Sintegra"
                        CentraMDIFilho(frm_Pai_Principal, frm_Exportar_Sintegra, 9)

                    Case "frm_Exportar_Contabilidade"
                        CentraMDIFilho(frm_Pai_Principal, frm_Exportar_Contabilidade, 9)

                    Case "frm_Exportar_SPED_Fiscal"
                        CentraMDIFilho(frm_Pai_Principal, frm_Exportar_SPED_Fiscal, 9)

                    Case "frm_Exportar_Outros"
                        CentraMDIFilho(frm_Pai_Principal, frm_Exportar_Outros, 9)

                    Case "frm_Importar_SPED"
                        CentraMDIFilho(frm_Pai_Principal, frm_Importar_SPED, 9)

                    Case "frm_Exportar_Contabilidade_CTE"
                        ' Item 9 of the option list is forced on and the list is locked before the
                        ' form is shown; SetItemChecked needs at least ten items in ckd_Opcoes,
                        ' otherwise it throws and the handler reports it without opening the form.
                        frm_Exportar_Contabilidade.ckd_Opcoes.Enabled = False
                        frm_Exportar_Contabilidade.ckd_Opcoes.SetItemChecked(9, True)
                        CentraMDIFilho(frm_Pai_Principal, frm_Exportar_Contabilidade, 9)

                    Case "frm_Importar_Arquivo_MFD_PDV_Cotepe"
                        CentraMDIFilho(frm_Pai_Principal, frm_Importar_Arquivo_MFD_PDV_Cotepe, 9)

                    Case "frm_Importar_Arquivo_Entrada_MD"
                        CentraMDIFilho(frm_Pai_Principal, frm_Importar_Arquivo_Entrada_MD, 9)

                    Case "frm_Exportar_RPS"
                        CentraMDIFilho(frm_Pai_Principal, frm_Exportar_RPS, 9)

                    Case "frm_Importar_Dados"
                        CentraMDIFilho(frm_Pai_Principal, frm_Importar_Dados, 9)

                    Case "frm_Exportar_SERASA"
                        CentraMDIFilho(frm_Pai_Principal, frm_Exportar_SERASA, 9)

                    Case "frm_Integracao_Mivorio_Tributario"
                        CentraMDIFilho(frm_Pai_Principal, frm_Integracao_Mivorio_Tributario, 9)

                    Case "frm_Exportar_Nota_Paulista"
                        CentraMDIFilho(frm_Pai_Principal, frm_Exportar_Nota_Paulista, 9)

                    Case "frm_Exportar_Arquivo_Livro_ISS_Eletronico"
                        CentraMDIFilho(frm_Pai_Principal, frm_Exportar_Arquivo_Livro_ISS_Eletronico, 9)

                    Case "frm_Importar_IE_SINTEGRA"
                        CentraMDIFilho(frm_Pai_Principal, frm_Importar_IE_SINTEGRA, 9)

                    Case "frm_Exportar_Inventario"
                        CentraMDIFilho(frm_Pai_Principal, frm_Exportar_Inventario, 9)

                    Case "frm_Importar_IBPT"
                        CentraMDIFilho(frm_Pai_Principal, frm_Importar_IBPT, 9)

                    Case "frm_Exportar_Contabilidade_Layout_Fixo"
                        CentraMDIFilho(frm_Pai_Principal, frm_Exportar_Contabilidade_Layout_Fixo, 9)

                    Case "frm_Integracao_Contabil_CTE"
                        ' CT-e accounting mode: option item 15 (Saídas - Conhecimento de Transporte) is forced on, and the export,
                        ' accounting entry and import groups are disabled so the user cannot
                        ' change them.
                        frm_Integracao_Mivorio_Tributario.grp_Opcoes_Exportacao.Enabled = False
                        ' If ckd_Opcoes has fewer than sixteen items this call throws after
                        ' grp_Opcoes_Exportacao has already been disabled, leaving the other two
                        ' groups enabled and the form unopened.
                        frm_Integracao_Mivorio_Tributario.ckd_Opcoes.SetItemChecked(15, True)
                        frm_Integracao_Mivorio_Tributario.grp_Lcto_Contabil.Enabled = False
                        frm_Integracao_Mivorio_Tributario.grp_Opcoes_Importacao.Enabled = False
                        CentraMDIFilho(frm_Pai_Principal, frm_Integracao_Mivorio_Tributario, 9)

                    Case "frm_Importar_Mivorio_Box"
                        CentraMDIFilho(frm_Pai_Principal, frm_Importar_Mivorio_Box, 9)

                    Case "frm_Exportar_FCI"
                        CentraMDIFilho(frm_Pai_Principal, frm_Exportar_FCI, 9)
                    Case "frm_Importar_NFCeSAT"
                        CentraMDIFilho(frm_Pai_Principal, frm_Importar_NFCeSAT, 9)
                    ' Tag strings must match these literals exactly, and the later tags do not
                    ' follow the frm_ prefix pattern, so a caller must pass them as written here.
                    Case "frmImportarRetornoRpsNFSe"
                        CentraMDIFilho(frm_Pai_Principal, frmImportarRetornoRpsNFSe, 9)
                    Case "frm_Exportar_Modelo"
                        CentraMDIFilho(frm_Pai_Principal, frm_Exportar_Modelo, 9)
                    Case "FrmTransmitirMovimentacoesAgrotoxicos"
                        CentraMDIFilho(frm_Pai_Principal, FrmTransmitirMovimentacoesAgrotoxicos, 9)
                    Case "FrmTransmitirReceituarios"
                        CentraMDIFilho(frm_Pai_Principal, FrmTransmitirReceituarios, 9)
                End Select

            End If
        Catch EX As Exception
            'Trata Erro
            Trata_Erros(EX.Message &
                        vbCrLf &
                        "Natureza do Evento: " &
                        System.Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub
End Class
