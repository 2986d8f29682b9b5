Imports nMivorio_Resources
Imports Filiais_Resources
Imports Configurações_Resources
Imports CrystalDecisions.CrystalReports.Engine
Imports nMivorio.Tools
Imports BemaFiscalNET
Imports nMivorio_NFe
Imports Impressoras_Termicas
Imports jalneMex
Imports Nfe_Arquivos
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Security.Cryptography.Pkcs
Imports Pririro
Imports Pririro.Fiscal
Imports Pririro.Exceptions
Imports Mivorio_Resources
Imports Caliburn.Micro
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Mapper
Imports Mivorio.Empresarial.Repositorio

Imports prj_PDV.CalcularImposto
Imports prj_PDV.ParserDimep
Imports System.Linq
Imports prj_PDV.ObterImpressoraEstoque

Partial Public Class frm_Principal

    Private Sub ObterComunicacoInformacoesSweda(ByVal tentarReconectar As Boolean)

        Dim Ds_Data_Reducao_Z As String = String.Empty
        Dim Ds_Hora_Reducao_Z As String = String.Empty
        Dim Dt_MOVIMENTO As String = String.Empty
        Dim iZPendente As String = String.Empty
        ' Buffers are filled with spaces to a fixed size before the printer calls write into them.
        ' The sizes are 2 for the pending-Z value, 6 for each date or time, 20 for the serial
        ' number and 18 for the grand total.
        iZPendente = Space(2)
        Dt_MOVIMENTO = Space(Len("000000"))
        Ds_Data_Reducao_Z = Space(Len("000000"))
        Ds_Hora_Reducao_Z = Space(Len("000000"))
        Variaveis.Nr_Fabricacao = Space(20)
        Vl_GT = Space(18)
        'Abre a Porta Serial
        Variaveis.iRetorno = ECF_ECF.ECF_AbrePortaSerial
        If Variaveis.iRetorno <> 1 Then
            ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Load Sistema - ECF_FechaPortaSerial")
        End If

        'Verifica Estado da Impressora 
        Variaveis.iRetorno = ECF_ECF.ECF_VerificaEstadoImpressoraMFD(Variaveis.iAck, Variaveis.iSt1, Variaveis.iSt2, Variaveis.iSt3)

        'Verifica Se Impressora Está Ligada
        Variaveis.iRetorno = ECF_ECF.ECF_VerificaImpressoraLigada
        If Variaveis.iRetorno <> 1 Then
            If Not ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Load Sistema - ECF_VerificaImpressoraLigada") Then
                ' Application.Exit does not stop the running method. Exit Sub keeps the rest of
                ' the startup from touching the printer.
                Application.Exit()
                Exit Sub
            End If
        End If

        'Verifica Numero de Serie da Impressoras/ Numero de Fabricação
        'ess numero a gnt somente envia para o fisco quando do arquivo CFN
        'e ele nao é muito visto por nos, ficando "escondido" no SINTEGRA
        Variaveis.iRetorno = ECF_ECF.ECF_NumeroSerieMFD(Variaveis.Nr_Fabricacao)
        If Variaveis.iRetorno <> 1 Then
            ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Load Sistema - ECF_NumeroSerieMFD")
        End If

        'Verifica Se Impressora Está Cadastrada - Se Sim, Pega o Código da Impressora
        If Busca_Impressora(Variaveis.Nr_Fabricacao) <= 0 Then
            ' An unregistered printer puts the till in read-only mode and stops here. The grand
            ' total, configuration and Z checks are skipped.
            X_Somente_Consulta = True
            MsgBox("IMPRESSORA NÃO CADASTRADA. FAVOR VERIFIQUE O CADASTRO!" & vbNewLine & "NÚMERO DE SÉRIE: " & Variaveis.Nr_Fabricacao, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Exit Sub
        End If

        ' The emulator has no grand total to read, so it gets 0 and skips the serial length check.
        If Trim(Variaveis.Nr_Fabricacao) <> "EMULADOR" Then
            Variaveis.iRetorno = ECF_ECF.ECF_GrandeTotal(Vl_GT)
            If Variaveis.iRetorno <> 1 Then ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Load Sistema - ECF_GrandeTotal")
            ' Sweda requires the untrimmed serial to be exactly 20 characters. Any other length
            ' ends the application.
            If Len(Variaveis.Nr_Fabricacao) <> 20 Then
                MsgBox("A IMPRESSORA FISCAL NÃO FOI INICIALIZADA CORRETAMENTE." & vbCr & "A APLICAÇÃO SERÁ FINALIZADA.", MsgBoxStyle.Critical, My.Application.Info.Title)
                Application.Exit()
                Exit Sub
            End If
        Else
            Vl_GT = 0
        End If

        'Verifica Estado da Impressora 
        If Variaveis.iRetorno <> 1 Then
            ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Load Sistema - ECF_VerificaEstadoImpressoraMFD")
        End If

        'Verifica se o PDV está configurado corretamente de acordo coma s regras do Fisco!  
        If Not Verifica_Configuracao_ECF() = True Then
            X_Somente_Consulta = True

            'Se cupom aberto, cancela
            If Variaveis.iSt1 >= 2 Then
                Variaveis.iRetorno = ECF_ECF.ECF_CancelaCupom
                If Variaveis.iRetorno <> 1 Then
                    ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Load Sistema - ECF_CancelaCupom")
                End If
            End If

            Cursor = Cursors.Default
        End If

        'Registra Mensagem1
        Dim DS_APL_MENSAGEM1 As String = "WWW.SOFTWARE.EXAMPLE"
        Variaveis.iRetorno = ECF_ECF.ECF_Registry_AplMensagem1(DS_APL_MENSAGEM1)
        If Variaveis.iRetorno <> 1 Then
            ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Load Sistema - ECF_Registry_AplMensagem1")
        End If

        'Verifica Cupom Aberto 
        If Not Get_Cupom_Aberto(True) Then
            'Verifica Hora da Ultima Redução Z
            Variaveis.iRetorno = ECF_ECF.ECF_DataHoraReducao(Ds_Data_Reducao_Z, Ds_Hora_Reducao_Z)
            If Variaveis.iRetorno <> 1 Then
                ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Load Sistema - ECF_DataHoraReducao")
            End If
            ' The value is reformatted only when it parses as a date. Otherwise the raw buffer,
            ' possibly spaces, is left as it was.
            If IsDate(Ds_Data_Reducao_Z) Then Ds_Data_Reducao_Z = Format(CDate(Ds_Data_Reducao_Z), "dd/MM/yyyy")

            'Verifica Data do Movimento da Ultima Redução Z
            Variaveis.iRetorno = ECF_ECF.ECF_DataMovimentoUltimaReducaoMFD(Dt_MOVIMENTO)
            If Variaveis.iRetorno <> 1 Then
                ECF_ECF.Sweda_Verifica_iRetorno_Impressora("Load Sistema - ECF_DataMovimentoUltimaReducaoMFD")
            End If
            ' Same rule: only a valid date is reformatted to dd/MM/yyyy.
            If IsDate(Dt_MOVIMENTO) Then Dt_MOVIMENTO = Format(CDate(Dt_MOVIMENTO), "dd/MM/yyyy")
        End If

        '*****************************************************************************
        'Rotina responsavel por verificar o status do Comprovante Não Fiscal.
        '*****************************************************************************
        'STATUS 1 - PODE EMITIR UM COMP NAO FISCAL 
        '*****************************************************************************
        'STATUS 2 - POR MOTIVOS DE FALHA DE ENERGIA, A SEGUINTE MENSAGEM APARECIA = 
        '"FALTA REDUZIR O COMPROMISS O NA TROCA DE PAPEL"
        '*****************************************************************************

        '*****************************************************************************
        'iZpendente - Retorna o número de comprovantes não fiscais pendentes.
        'Esse numero apresentado se refere ao numero de comprovantes não fiscais pendentes
        'ou seja, não considera os comprovantes não pedentes como já cancelados ou 
        'devidemente finalizados e impressos para a chamada da nova Z
        'Esse numero pode ser baseado para listar no arquivo do ECF "TXZ" ou seja,
        'caso seja cefinido um comprovante pendente Xz Pendente = 2, teremos presente no
        'LXZ, TXZ e MXZ no minumo 2 comprovantes não fiscais, não considerando as vinculações
        '*****************************************************************************

        'Montar o Caixa / Cabeçalho do Cupom / Itens Perdidos
        Try

            Variaveis.iRetorno = ECF_ECF.ECF_VerificaZPendente(iZPendente)

            ' Only a value of 1 closes the till. 2, blank or any other value opens it.
            If iZPendente = 1 Then
                'Valor de iZPendente = 1 == Não Pode Emitir Novos Comprovantes
                'Valor de iZPendente = 2 == Comprovante Não Pode Ser Emitido
                Montar_Caixa_Fechado_Global(False)
            Else
                Montar_Caixa_Aberto_Global(False)
            End If

            ' Only iSt1 = 2 rebuilds the coupon header, the sale and the lost items.
            If Variaveis.iSt1 = 2 Then
                Montar_Cabecalho_Cupom_Global()
                Montar_Caixa_Venda_Global()
                Montar_Itens_Perdidos_Global()
            End If

            ' Payment methods are loaded whether the till ended up open or closed.
            Carrega_Formas_Pagamento(cmb_FormaPagamento, 0)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try

    End Sub

    Private Sub ObterInformacoesNFCE()

        CarregarConfiguracoesTokenNFCE()

        'Mostra o Documento
        st_NrDocumeto.Visible = True

        'Verifica Se Impressora Está Cadastrada - Se Sim, Pega o Código da Impressora
        If Busca_Impressora(Variaveis.Nr_Fabricacao) <= 0 Then
            X_Somente_Consulta = True
            MsgBox("IMPRESSORA NÃO CADASTRADA. FAVOR VERIFIQUE O CADASTRO!" & vbNewLine & "NÚMERO DE SÉRIE: " & Variaveis.Nr_Fabricacao, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Exit Sub
        End If

        ' A missing series also sets read-only mode, but the method goes on building the till. An
        ' unregistered printer returns instead.
        If Variaveis.Cd_Serie_NFCe <= 0 Then
            X_Somente_Consulta = True
            MsgBox("SÉRIE NFC-e NÃO CONFIGURADA!" & vbNewLine & "VERIFIQUE O CADASTRO DE IMPRESSORAS PDV/ECF." & vbNewLine & "CÓDIGO IMPRESSORA: " & Variaveis.Cd_Impressora, MsgBoxStyle.Exclamation, My.Application.Info.Title)
        End If

        Montar_Caixa_Aberto_Global(False)

        'rotina responsavel por carregar todos os itens fora de caixa 
        Montar_Itens_Perdidos_Global()

        AlteraNomeMenuQuandoNfce(Variaveis.Codigo_Modelo_Impressora)

        'Carrega o valor do caixa colocado na sangria();
        If st_PDV.Text > 0 Then
            Montar_Caixa_Venda_Global()
        End If

        'Verifica o tipo de tributação do ICMS 
        Verifica_Configuracoes_NFCe()

        'Carrega a Forma de Pagamento
        Carrega_Formas_Pagamento(cmb_FormaPagamento, 0)
        ' The serial is copied to the ECF field only after the NFC-e till is fully built. An early
        ' return above leaves the field unchanged.
        Variaveis.Nr_Fabricacao_ECF = Variaveis.Nr_Fabricacao
        Cursor = Cursors.Default

    End Sub

    Private Sub AlteraNomeMenuQuandoNfce(codigoImpressora As Long)
        Try
            Select Case codigoImpressora
                Case ModeloImpressora.Nfce
                    ' The menu text changes from ECF to NFCe only for model 9 and when the state's
                    ' PAF configuration code is 2.
                    If _entidadeRepositorio.ObterCodigoConfiguracaoPafEcPorEstado(st_UF.Text) = 2 Then
                        mnu_Fiscal_IdentificacaoPAF.Text = mnu_Fiscal_IdentificacaoPAF.Text.Replace("ECF", "NFCe")
                        mnu_Fiscal_Registros_PAFECF.Text = mnu_Fiscal_Registros_PAFECF.Text.Replace("ECF", "NFCe")
                    End If
            End Select
        Catch ex As Exception
            ' Logs the stack trace rather than the message, unlike the other handlers in this
            ' class.
            Trata_Erros(ex.StackTrace.ToString & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Name, Nothing)
        End Try
    End Sub

    Private Sub ObterComunicacaoInformacoesPririroUSB(ByVal tentarReconectar As Boolean)

        Dim iFlagFiscal As Integer
        Dim DS_RETORNO_IMPRESSORA As String
        Dim KEY_WINDOWS As String

        'Pega o GT
        Variaveis.Nr_Fabricacao = Space(20)
        Vl_GT = Space(18)

        Dim Ds_Data_Reducao_Z As String = Space(7)
        Dim Dt_MOVIMENTO As String = Space(7)
        Dim Ds_Hora_Reducao_Z As String = Space(7)

        'Verifica Numero de Serie da Impressoras/ Numero de Fabricação
        'ess numero a gnt somente envia para o fisco quando do arquivo CFN
        'e ele nao é muito visto por nos, ficando "escondido" no SINTEGRA
        KEY_WINDOWS = Space(1)

        ' Without reconnecting, the serial is read once and any exception is ignored. The blank
        ' 20-space buffer then goes on to the registration check.
        If tentarReconectar = False Then
            Try
                Variaveis.iRetorno = Pririro_ECF.Pririro_FI_NumeroSerieMFD(Variaveis.Nr_Fabricacao)
                ' Copied after every read so the ECF field always holds the latest serial, even
                ' when the read failed.
                Variaveis.Nr_Fabricacao_ECF = Variaveis.Nr_Fabricacao

                If Variaveis.iRetorno <> 1 Then
                    Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Pririro_FI_NumeroSerieMFD", True)
                End If
            Catch ex As Exception
            End Try
        Else
            ' Retry loop for reconnecting. It leaves only when the trimmed serial number is
            ' exactly 20 characters, so it keeps running while the printer does not answer. Each
            ' pass can read the serial up to three times and then waits 2 seconds.
            Do 'Cria laço de repetição e executa pelo menos uma vez
                Try
                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_NumeroSerieMFD(Variaveis.Nr_Fabricacao)
                    Variaveis.Nr_Fabricacao_ECF = Variaveis.Nr_Fabricacao

                    If Variaveis.iRetorno <> 1 Then
                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Pririro_FI_NumeroSerieMFD", True)
                    End If

                    'Monta o caixa somente se encontrar o número de fabricação!
                    If Len(Trim(Variaveis.Nr_Fabricacao)) = 20 Then
                        Exit Do
                    End If

                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_NumeroSerieMFD(Variaveis.Nr_Fabricacao)
                    Variaveis.Nr_Fabricacao_ECF = Variaveis.Nr_Fabricacao

                    If Variaveis.iRetorno <> 1 Then
                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Pririro_FI_NumeroSerieMFD", True)
                    End If

                    'Monta o caixa somente se encontrar o número de fabricação!
                    If Len(Trim(Variaveis.Nr_Fabricacao)) = 20 Then
                        Exit Do
                    End If

                    If Trim(DS_RETORNO_IMPRESSORA) <> "" Then
                        MsgBox(DS_RETORNO_IMPRESSORA, MsgBoxStyle.Critical, My.Application.Info.Title)
                    End If

                    ' Forces the Catch path so a failed pass stores an error message. The first
                    ' message stored is shown in a box on every later failed pass.
                    Err.Raise(1)

                Catch ex As Exception

                    Variaveis.iRetorno = Pririro_ECF.Pririro_FI_NumeroSerieMFD(Variaveis.Nr_Fabricacao)
                    Variaveis.Nr_Fabricacao_ECF = Variaveis.Nr_Fabricacao

                    If Variaveis.iRetorno <> 1 Then
                        Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Pririro_FI_NumeroSerieMFD", True)
                    End If

                    ' Only the first error message is kept. Later exceptions do not replace it.
                    If Trim(DS_RETORNO_IMPRESSORA) = "" Then
                        DS_RETORNO_IMPRESSORA = ex.Message
                    End If
                End Try

                Threading.Thread.Sleep(2000)
            Loop

        End If

        'Verifica Se Impressora Está Cadastrada - Se Sim, Pega o Código da Impressora
        If Busca_Impressora(Variaveis.Nr_Fabricacao) <= 0 Then
            X_Somente_Consulta = True
            MsgBox("IMPRESSORA NÃO CADASTRADA. FAVOR VERIFIQUE O CADASTRO!" & vbNewLine & "NÚMERO DE SÉRIE: " & Variaveis.Nr_Fabricacao, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Exit Sub
        End If

        If Trim(Variaveis.Nr_Fabricacao) <> "EMULADOR" Then
            Variaveis.iRetorno = Pririro_ECF.Pririro_FI_GrandeTotal(Vl_GT)
            If Variaveis.iRetorno <> 1 Then Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Pririro_FI_GrandeTotal", True)
            ' Pririro accepts a serial of 19 or more characters here. Sweda requires exactly 20.
            If Len(Variaveis.Nr_Fabricacao) < 19 Then
                MsgBox("A IMPRESSORA FISCAL NÃO FOI INICIALIZADA CORRETAMENTE." & vbCr & "A APLICAÇÃO SERÁ FINALIZADA.", MsgBoxStyle.Critical, My.Application.Info.Title)
                Application.Exit()
                Exit Sub
            End If
        Else
            Vl_GT = 0
        End If

        'iFlagFiscal() = 1 Cupom aberto
        'iFlagFiscal() = 3 Redução Z
        'iFlagFiscal() = 33 FIM da redução Z  
        'iFlagFiscal() = 37 Redução Z Pendente

        'iFlagFiscal() = 4 Leitura X
        'iFlagFiscal() = 64 FIM Leitura X 

        Variaveis.iRetorno = Pririro_ECF.Pririro_FI_FlagsFiscais(iFlagFiscal)
        If Variaveis.iRetorno <> 1 Then Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Pririro_FI_FlagsFiscais", True)

        'Verifica se o PDV está configurado corretamente de acordo coma s regras do Fisco!  
        If Not Verifica_Configuracao_ECF() = True Then
            X_Somente_Consulta = True

            'Se cupom aberto, cancela
            If iFlagFiscal = 1 Or iFlagFiscal = 33 Or iFlagFiscal = 35 Or iFlagFiscal = 37 Then
                Cancelar_Cupom_Global(False, False)
            End If
        End If

        'Verifica Cupom Aberto 
        If Not Get_Cupom_Aberto(False) Then

            'Verifica Hora da Ultima Redução Z
            Variaveis.iRetorno = Pririro_ECF.Pririro_FI_DataHoraReducao(Ds_Data_Reducao_Z, Ds_Hora_Reducao_Z)
            If Variaveis.iRetorno <> 1 Then
                Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Load Sistema - Pririro_FI_DataHoraReducao", False)
            End If
            ' The buffer is kept as returned unless it parses as a date.
            If IsDate(Ds_Data_Reducao_Z) Then Ds_Data_Reducao_Z = Format(CDate(Ds_Data_Reducao_Z), "dd/MM/yyyy")

            'Verifica Data do Movimento da Ultima Redução Z
            Variaveis.iRetorno = Pririro_ECF.Pririro_FI_DataMovimentoUltimaReducaoMFD(Dt_MOVIMENTO)
            If Variaveis.iRetorno <> 1 Then
                Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Load Sistema - Pririro_FI_DataMovimentoUltimaReducaoMFD", False)
            End If
            If IsDate(Dt_MOVIMENTO) Then Dt_MOVIMENTO = Format(CDate(Dt_MOVIMENTO), "dd/MM/yyyy")

        End If

        'Montar o Caixa / Cabeçalho do Cupom / Itens Perdidos
        Try
            Select Case iFlagFiscal

                ' These flags rebuild the open sale. The set differs from the cancel set: 3 is
                ' rebuilt but never cancelled, and 33 is cancelled but not rebuilt.
                Case 1, 3, 35, 37 'Caixa Aberto ou Redução Z Pendente ou fim de Leitura X            
                    Montar_Cabecalho_Cupom_Global()
                    Montar_Caixa_Venda_Global()
                    Montar_Itens_Perdidos_Global()

                Case Else
                    ' When a Z reduction blocks the till, X_Somente_Consulta is raised only long
                    ' enough for ColocarPDVModoConsulta to disable the controls. If a Z reduction
                    ' is pending, the Z menus are enabled again so the operator can run it.
                    If VerificarBloqueioPorRzPririro() Then
                        Montar_Caixa_Fechado_Global(False)
                        X_Somente_Consulta = True
                        ColocarPDVModoConsulta()
                        If Verifica_RZ_Pendente(Variaveis.Codigo_Modelo_Impressora) Then
                            mnu_Fiscal_ReducaoZ.Enabled = True
                            mnu_Fiscal_MovRedZ.Enabled = True
                        End If
                        ' The flag is cleared here, so later code that reads X_Somente_Consulta
                        ' does not see this till as read-only. The controls disabled above stay
                        ' disabled.
                        X_Somente_Consulta = False
                    Else
                        Montar_Caixa_Aberto_Global(False)
                    End If
            End Select

            'Carrega a Forma de Pagamento
            Carrega_Formas_Pagamento(cmb_FormaPagamento, 0)

        Catch ex As Pririro.PririroException
            MsgBox(ex.Message)

        End Try

    End Sub

    Private Sub ObterInformacoesSat()

        'Mostra o Documento
        st_NrDocumeto.Visible = True

        'Verifica Se Impressora Está Cadastrada - Se Sim, Pega o Código da Impressora
        If Busca_Impressora(Variaveis.Nr_Fabricacao) <= 0 Then
            X_Somente_Consulta = True
            MsgBox("IMPRESSORA NÃO CADASTRADA. FAVOR VERIFIQUE O CADASTRO!" & vbNewLine & "NÚMERO DE SÉRIE: " & Variaveis.Nr_Fabricacao, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Exit Sub
        End If

        ' A missing series sets read-only mode, but the till is still built and SAT activation
        ' still runs.
        If Variaveis.Cd_Serie_SAT_CFe <= 0 Then
            X_Somente_Consulta = True
            MsgBox("SÉRIE SAT CF-e NÃO CONFIGURADA!" & vbNewLine & "VERIFIQUE O CADASTRO DE IMPRESSORAS PDV/ECF." & vbNewLine & "CÓDIGO IMPRESSORA: " & Variaveis.Cd_Impressora, MsgBoxStyle.Exclamation, My.Application.Info.Title)
        End If

        ' A stored "0" gives "T". Any other value, an empty result included, gives "A".
        Variaveis.Ds_A_Arredonda_T_Trunca = If(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, Name, "X_PADRAO_CALCULO_ICMS", "TBL_PDV_IMPRESSORAS", "CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND " & "CD_FILIAL = " & Variaveis.Codigo_Filial & " AND CD_IMPRESSORA = " & Variaveis.Nr_Codigo_Impressora_PDV, "", "", False) = "0", "T", "A")

        Montar_Caixa_Aberto_Global(False)

        'rotina responsavel por carregar todos os itens fora de caixa 
        Montar_Itens_Perdidos_Global()

        'Carrega o valor do caixa colocado na sangria();
        If st_PDV.Text > 0 Then
            Montar_Caixa_Venda_Global()
        End If

        'Carrega a Forma de Pagamento
        Carrega_Formas_Pagamento(cmb_FormaPagamento, 0)

        ' SAT activation runs after the till is built, even when read-only mode was set above.
        Variaveis.PDVSat = SATCFe.AtivacaoSAT.Novo(CInt(Variaveis.Codigo_Empresa), CInt(Variaveis.Codigo_Filial))

    End Sub

    Private Sub ObterInformacoesMFE()

        'Mostra o Documento
        st_NrDocumeto.Visible = True

        'Verifica Se Impressora Está Cadastrada - Se Sim, Pega o Código da Impressora
        If Busca_Impressora(Variaveis.Nr_Fabricacao) <= 0 Then
            X_Somente_Consulta = True
            MsgBox("IMPRESSORA NÃO CADASTRADA. FAVOR VERIFIQUE O CADASTRO!" & vbNewLine & "NÚMERO DE SÉRIE: " & Variaveis.Nr_Fabricacao, MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Exit Sub
        End If

        If Variaveis.Cd_Serie_SAT_CFe <= 0 Then
            X_Somente_Consulta = True
            MsgBox("SÉRIE SAT CF-e NÃO CONFIGURADA!" & vbNewLine & "VERIFIQUE O CADASTRO DE IMPRESSORAS PDV/ECF." & vbNewLine & "CÓDIGO IMPRESSORA: " & Variaveis.Cd_Impressora, MsgBoxStyle.Exclamation, My.Application.Info.Title)
        End If

        ' Same rule as the SAT path: "0" gives "T", anything else gives "A".
        Variaveis.Ds_A_Arredonda_T_Trunca = CStr(IIf(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, Name, "X_PADRAO_CALCULO_ICMS", "TBL_PDV_IMPRESSORAS", "CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND " & "CD_FILIAL = " & Variaveis.Codigo_Filial & " AND CD_IMPRESSORA = " & Variaveis.Nr_Codigo_Impressora_PDV, "", "", False) = "0", "T", "A"))

        Montar_Caixa_Aberto_Global(False)

        'rotina responsavel por carregar todos os itens fora de caixa 
        Montar_Itens_Perdidos_Global()

        'Carrega o valor do caixa colocado na sangria();
        If st_PDV.Text > 0 Then
            Montar_Caixa_Venda_Global()
        End If

        'Carrega a Forma de Pagamento
        Carrega_Formas_Pagamento(cmb_FormaPagamento, 0)

        Variaveis.PDVSat = SATCFe.AtivacaoSAT.Novo(CInt(Variaveis.Codigo_Empresa), CInt(Variaveis.Codigo_Filial))

    End Sub

    Private Sub VerificarReducoesZPendentes()

        ' Pending Z checks apply only to these printer models, outside DF and TO, and only when
        ' VerificarCNAE returns True.
        If Funcoes.Contains(Variaveis.Codigo_Modelo_Impressora, New Long() {ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb}) AndAlso Not Funcoes.Contains(st_UF.Text, New String() {"DF", "TO"}) AndAlso VerificarCNAE() Then

            lbl_Produto.Text = "VALIDANDO RZ PENDENTES PAF-ECF"
            st_Status.Text = "VALIDANDO RZ PENDENTES PAF-ECF"

            ' The PDV functions are disabled and the check stops once untransmitted Z records for
            ' this printer reach 99999.
            If Funcoes.retornarValorConsulta(Of Integer)("SELECT count(*) FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = " & Variaveis.Cd_Impressora & " AND X_TRANSMITIDA <> 1", 0, False) >= 99999 Then
                desabilitarFuncoesPdv()
                Exit Sub
            End If

            ' Five or more untransmitted requirement records for this company and branch also
            ' disable the PDV functions.
            If Funcoes.retornarValorConsulta(Of Integer)(String.Format("SELECT COUNT(*) FROM TBL_PDV_PAF_REQUISITO_LIX WHERE CD_EMPRESA = {0} AND CD_FILIAL = {1} AND X_TRANSMITIDO = 0", Variaveis.Codigo_Empresa, Variaveis.Codigo_Filial), 0, False) >= 5 Then
                desabilitarFuncoesPdv()
                Exit Sub
            End If

            Dim conexao As New jalneMex.Conexao() With {
                .X_PDV_Principal = True,
                .Ds_Usuario = st_Usuario.Text,
                .Ds_Periodo = st_Periodo.Text,
                .Ds_UF = st_UF.Text,
                .st_Status_Principal = st_Status,
                .Tag_Exportacao = "",
                .frm_Pai_Principal = Me,
                .CnBanco_Principal = ConexaoBd.CnBanco,
                .Codigo_Empresa_Principal = Variaveis.Codigo_Empresa,
                .Codigo_Filial_Principal = Variaveis.Codigo_Filial,
                .Codigo_Usuario_Principal = Variaveis.Codigo_Usuario,
                .ErrorProvider_Principal = ErrorProvider,
                .img_Menus_Principal = img_Menus,
                .sta_Menu_Principal = sta_Menu,
                .Loading_Principal = My.Forms.frm_Aguarde_Processamento.Loading,
                .Ds_Caminho_Arquivo_Principal = My.Application.Info.DirectoryPath & "\PafEcf\",
                .Ds_Nome_Arquivo_Principal = Variaveis.Ds_Laudo & ".txt",
                .Dt_Inventario_Principal = CStr(DateTime.Now),
                .Dt_Inicial_Principal = CStr(DateTime.Now),
                .Dt_Final_Principal = CStr(DateTime.Now),
                .Codigo_Impressora_Principal = Variaveis.Cd_Impressora,
                .User_DB_Principal = ConexaoBd.User_DB,
                .Senha_DB_Principal = ConexaoBd.Senha_DB,
                .Ds_Database_Name_Principal = ConexaoBd.DataBase
            }

            Dim credenciamento As New jalneMex.DadosCredenciamentoPAF() With {
                .CNPJDesenvolvedor = "11222333000181",
                .NomeComercial = "MIVORIO EMPRESARIAL PDV",
                .NomeEmpresaDesenvolvedor = "MIVORIO SISTEMAS LTDA"
            }

            ' Single quotes in the state code are doubled so the value stays one SQL string
            ' literal.
            Dim numeroCredenciamento As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, Name, "DS_CREDENCIAMENTO", "SEL_PDV_PAF_ECF_CREDENCIAMENTO_UF", "DS_UF = '" & Replace(st_UF.Text, "'", "''") & "'", "", "", False)
            ' When no accreditation is found for the state, a fixed placeholder number is used
            ' instead.
            If String.IsNullOrWhiteSpace(numeroCredenciamento) Then
                credenciamento.NumeroCredenciamento = "0000000000000"
            Else
                credenciamento.NumeroCredenciamento = numeroCredenciamento
            End If
            credenciamento.Versao = "20.11.0.0"

            Dim estoqueRz As New jalneMex.Estoque_RZ(conexao, credenciamento, Variaveis.Ds_Nome_Certificado)
            Dim validacao As New jalneMex.ValidacaoPendencias()

        End If

    End Sub

    Private Sub VerificarPromocaoBalanca()

        st_Status.Text = "Aguarde... Buscando Se Usa Produto em Promoção na Balança."
        lbl_Produto.Text = "Aguarde... Buscando Se Usa Produto em Promoção na Balança."

        ' A blank result means False. Any other text goes through CBool, so "True" or "1" gives
        ' True and text that is not boolean raises an exception.
        Variaveis.Utiliza_Produto_Em_Promocao_Na_Balanca = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, Name, "X_UTILIZA_PRODUTO_EM_PROMOCAO_NA_BALANCA", "SEL_PDV_IMPRESSORAS", "CD_IMPRESSORA = " & Variaveis.Cd_Impressora, "", "", False)

        If Trim(Variaveis.Utiliza_Produto_Em_Promocao_Na_Balanca) <> "" Then
            Variaveis.X_Utiliza_Produto_Em_Promocao_Na_Balanca = CBool(Variaveis.Utiliza_Produto_Em_Promocao_Na_Balanca)
        Else
            Variaveis.X_Utiliza_Produto_Em_Promocao_Na_Balanca = False
        End If

    End Sub

    Private Sub ColocarPDVModoConsulta()

        ' Read-only mode disables sales input, fiscal menus and the printed flag on frm_MF.
        ' Otherwise only the ready status is shown.
        If X_Somente_Consulta Then
            lbl_Produto.Text = "PAF-ECF SOMENTE PARA CONSULTA"
            st_Status.Text = "PAF-ECF SOMENTE PARA CONSULTA"
            pnl_Funcoes.Enabled = False
            txt_Codigo_Barra.Enabled = False
            mnu_Fiscal_IdentificacaoPAF.Enabled = False
            mnu_Fiscal_ImprimirCarne.Enabled = False
            mnu_Fiscal_ImprimirComprovanteEntrega.Enabled = False
            mnu_Fiscal_Parametro_Configuracao.Enabled = False
            mnu_Fiscal_ReducaoZ.Enabled = False
            mnu_Fiscal_TabIndiceTecnicoProducao.Enabled = False
            mnu_Fiscal_LeituraX.Enabled = False
            mnu_Fiscal_MovRedZ.Enabled = False
            mnu_Financeiro.Enabled = False
            mnu_Fiscal_TEF.Enabled = False
            mnu_Outras_Funcoes.Enabled = False
            mnu_Programar_ECF.Enabled = False
            mnu_Fiscal_LMF.Enabled = False
            My.Forms.frm_MF.X_IMPRESSO.Checked = False
            My.Forms.frm_MF.X_IMPRESSO.Enabled = False
        Else
            st_Status.Text = "Pronto."
            lbl_Produto.Text = "Pronto."
        End If

    End Sub

    Private Sub ExecutarAjustesFinais()

        ' For these models the order is: load the printer configuration, send stock to the tax
        ' authority, then open the till.
        If Funcoes.Contains(Variaveis.Codigo_Modelo_Impressora, New Long() {ModeloImpressora.Pririro, ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb}) Then
            Get_Configuracoes_Impressoras()
            EnviarEstoqueFisco(False, 0, False)
            Abrir_Caixa_Global()
        ElseIf Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.Nfce Then
            ObterMarcaImpressora()
            Variaveis.Nr_Caixa_ECF = CStr(BuscarCodigoCaixa())
        End If

        ' Model 6 also sets the printer path, after the steps for its group have run.
        If Variaveis.Codigo_Modelo_Impressora = ModeloImpressora.ElginX5 Then
            Set_Path_ECF()
        End If

    End Sub

End Class
