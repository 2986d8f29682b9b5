' Handles the start of a sale on the main point-of-sale form: reading the customer's tax document
' from the PinPad, inserting the sale header into TBL_PDV, and readying the cashier for scanning.
' ObterDadosClientePinPad fills form-level fields that CadastrarCupom later reads, such as
' X_Informou_Nr_CNPJ_Inicio_Venda_Cupom and Dados_Lancamento_Importar. CadastrarCupom writes the
' new row's key into st_PDV.Text, and the PinPad method uses that text to find and update the same
' PDV row. Abrir_Caixa_Global opens the cash-movement form when Get_Cupom_Aberto returns False,
' checks ECF paper, then enables barcode entry.
Imports System.Management
Imports CrystalDecisions.CrystalReports.Engine
Imports TalneTix.Repositorio.PDV

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    Public Function ObterDadosClientePinPad() As Boolean
        Try
            ' When PinPad capture is not configured, the method returns the same False that a
            ' cancelled or failed read returns.
            If Not _solicitaCpfCnpjPinPad Then
                MsgBox("Solicitação via PinPad não configurada!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Return False
            End If
            ' Each call creates a new TEF_Dedicado bound to the current ECF printer object and
            ' keeps it in TefDedicado.
            TefDedicado = New TEF_Dedicado(ImpressoraECF)
            Dim cpfCnpj = TefDedicado.SolicitaCPF_SITEF(False)

            ' An empty reply, or one containing "Erro", means no document was captured. No form
            ' state has changed yet at this point.
            If String.IsNullOrWhiteSpace(cpfCnpj) OrElse cpfCnpj.Contains("Erro") Then
                Return False
            End If

            ' An empty status label means no PDV row exists yet, so key 0 is passed. If nothing
            ' comes back, the row update is skipped.
            Dim pdv = _pdvRepositorio.ObterPdv(If(String.IsNullOrWhiteSpace(st_PDV.Text), 0, st_PDV.Text))
            If pdv IsNot Nothing Then
                pdv.InformouCpfCnpjCupom = True
                pdv.NumeroCpfCnpj = cpfCnpj
                _pdvRepositorio.AtualizarEntidade(pdv)
            End If

            X_Informou_Nr_CNPJ_Inicio_Venda_Cupom = True
            InformouCPFCNPJFinalVenda = True

            ' The entity table is queried only when the captured document differs from the one
            ' already loaded. If no entity matches, the previous import data stays in place.
            If Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade Is Nothing OrElse Not Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade.Equals(cpfCnpj) Then
                Dim entidade = New TalneTix.Repositorio.Cadastros.EntidadeRepositorio().ObterEntidadeCpfCnpjJoinEndereco(cpfCnpj)

                If entidade IsNot Nothing Then
                    DS_UF_Entidade = entidade.UFRG
                    Ds_Endereco_Cliente = entidade.Endereco
                    Dados_Lancamento_Importar = New Dados_Importar_Cupom(cpfCnpj, entidade.Nome, Ds_Endereco_Cliente, CStr(entidade.Codigo), DS_UF_Entidade, False)
                End If
            Else
                txt_Cliente.Text = Dados_Lancamento_Importar.Cd_Entidade
            End If

            ' Start and end document fields get the same value, so either stage of the sale sees
            ' it.
            Nr_CNPJ_Termina_Venda_Cupom = cpfCnpj
            Nr_CNPJ_Inicia_Venda_Cupom = cpfCnpj

            Informou_Nr_CNPJ_Termina_Venda_Cupom = Nr_CNPJ_Termina_Venda_Cupom
            Informou_Nr_CNPJ_Inicio_Venda_Cupom = Nr_CNPJ_Inicia_Venda_Cupom
            Return True
        Catch ex As Exception
            ' On any exception the imported customer data is reset to an empty instance, so a
            ' half-finished lookup is not carried into the coupon.
            Dados_Lancamento_Importar = New Dados_Importar_Cupom
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds a Cupom from form-level sale state and inserts it. The three string parameters are
    ''' read only for the models in the second Case branch, and there they must parse as a date and
    ''' integers.
    ''' </summary>
    Private Sub CadastrarCupom(ByVal DtHr_Ultimo_Cupom As String, ByVal nr_cupom As String, ByVal Cupom_Emitidos As String)

        Dim _Cupom As New Cupom

        ' Server time is fetched once and reused for the launch date and time, and for the fiscal
        ' date on electronic models, so these values match.
        jalneMex.Variaveis.Dt_Servidor = Funcoes.Busca_DataHora_Servidor(4)

        _Cupom.CD_USUARIO = Codigo_Usuario
        _Cupom.CD_USUARIOAT = Codigo_Usuario
        _Cupom.CD_EMPRESA = Codigo_Empresa
        _Cupom.CD_FILIAL = Codigo_Filial
        _Cupom.NR_SERIE = Nr_Fabricacao

        ' CInt throws if the imported customer code is not numeric.
        _Cupom.CD_CLIENTE = If(Dados_Lancamento_Importar.Cd_Entidade Is Nothing, Cd_Cliente, CInt(Dados_Lancamento_Importar.Cd_Entidade))

        ' The document number is read back from the entity record by customer code, not taken from
        ' the PinPad input.
        _Cupom.NR_CPFCNPJ = Funcoes.retornarValorConsulta(Of String)($"select NR_CPFCNPJ from TBL_ENTIDADES WHERE CD_ENTIDADE = {_Cupom.CD_CLIENTE}", Nothing)

        _Cupom.CD_FORMA_PAGAMENTO = Cd_Forma_Pagamento

        ' A zero or negative origin code is stored as Nothing rather than 0.
        If Cd_Pre_Venda > 0 Then
            _Cupom.CD_PRE_VENDA = Cd_Pre_Venda
        Else
            _Cupom.CD_PRE_VENDA = Nothing
        End If

        If Cd_DAV > 0 Then
            _Cupom.CD_DAV = Cd_DAV
        Else
            _Cupom.CD_DAV = Nothing
        End If

        If Cd_DAV_OS > 0 Then
            _Cupom.CD_DAV_OS = Cd_DAV_OS
        Else
            _Cupom.CD_DAV_OS = Nothing
        End If

        _Cupom.CD_VENDEDOR = Cd_Vendedor
        _Cupom.CD_STATUS = 1
        _Cupom.CD_IMPRESSORA = Cd_Impressora

        ' Round-tripping through dd/MM/yyyy drops the time, so 15/03 14:05:10 becomes 15/03
        ' 00:00:00.
        _Cupom.DT_LANCAMENTO = CDate(Format(CDate(jalneMex.Variaveis.Dt_Servidor), "dd/MM/yyyy"))
        _Cupom.HR_LANCAMENTO = CDate(jalneMex.Variaveis.Dt_Servidor)


        Select Case Codigo_Modelo_Impressora

            Case ModeloImpressora.Pririro  'ECF
                _Cupom.DT_CUPOM_FISCAL = ImpressoraECF.Informacao.DataHoraUltimoDocumento
                _Cupom.HR_CUPOM_FISCAL = ImpressoraECF.Informacao.DataHoraUltimoDocumento
                _Cupom.NR_CUPOM_FISCAL = ImpressoraECF.Cupom.Numero
                _Cupom.NR_CONTADOR_CUPOM_FISCAL = ImpressoraECF.Informacao.NumeroCuponsEmitidos

            Case ModeloImpressora.Daruma, ModeloImpressora.Urano, ModeloImpressora.Epson, ModeloImpressora.ElginX5, ModeloImpressora.Sweda, ModeloImpressora.ElginFitPadraoFiscnet, ModeloImpressora.PririroUsb 'DARUMA/BEM/EP/DR700/SWEDA/DIEBOLD

                _Cupom.DT_CUPOM_FISCAL = CDate(Format(CDate(DtHr_Ultimo_Cupom), "dd/MM/yyyy HH:mm:ss"))
                _Cupom.HR_CUPOM_FISCAL = CDate(Format(CDate(DtHr_Ultimo_Cupom), "dd/MM/yyyy HH:mm:ss"))
                _Cupom.NR_CUPOM_FISCAL = CInt(nr_cupom)
                _Cupom.NR_CONTADOR_CUPOM_FISCAL = CInt(Cupom_Emitidos)

            Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe     'SAT/NFCE
                _Cupom.DT_CUPOM_FISCAL = jalneMex.Variaveis.Dt_Servidor
                _Cupom.HR_CUPOM_FISCAL = jalneMex.Variaveis.Dt_Servidor
                ' For NFC-e, SAT and MFe no fiscal number exists yet, so zeros are stored.
                _Cupom.NR_CUPOM_FISCAL = 0
                _Cupom.NR_CONTADOR_CUPOM_FISCAL = 0

        End Select

        ' Imported discount and freight are applied only when the sale comes from a pre-sale, a
        ' DAV or a DAV OS.
        If Cd_Pre_Venda > 0 Or Cd_DAV > 0 Or Cd_DAV_OS > 0 Then
            _Cupom.VL_DESCONTO = CDbl(Vl_Desconto_Importado)
        End If

        If Cd_Pre_Venda > 0 Or Cd_DAV > 0 Or Cd_DAV_OS > 0 Then
            _Cupom.VL_ACRESCIMO = CDbl(Vl_Frete)
        End If

        If Cd_DAV > 0 Then
            _Cupom.CD_VENDEDOR_INDICADOR = If(Trim(Cd_Vendedor_Indicador) <> "", Cd_Vendedor_Indicador, Nothing)
        End If


        ' The flag is consumed here, so the next coupon does not inherit it.
        If X_Informou_Nr_CNPJ_Inicio_Venda_Cupom Then
            _Cupom.X_INFORMOU_CPFCNPJ_CUPOM = True
            X_Informou_Nr_CNPJ_Inicio_Venda_Cupom = False
        End If

        ' Inserir returns the new row's key. GravarMD5 below and ObterDadosClientePinPad both
        ' depend on this label.
        st_PDV.Text = TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.Inserir(New Mivorio.Mapper.GeradorSql().GerarSqlInsercaoControles(_Cupom, "TBL_PDV"))
        st_Ultimo_Cupom.Text = "Últ. Cupom: " & _Cupom.NR_CUPOM_FISCAL

        ' Electronic models mark the coupon as open and clear the document-number label.
        If Funcoes.Contains(Codigo_Modelo_Impressora, New Long() {ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe}) Then
            X_Cupom_Aberto_NFCE_SAT = True
            st_NrDocumeto.Text = ""
        End If

        GravarMD5(String.Format("CD_PDV = {0}", st_PDV.Text), "TBL_PDV")

    End Sub

    Private Sub Abrir_Caixa_Global()
        Try


            If Not Get_Cupom_Aberto(True) Then
                Centra_Pesquisa_Sem_Maximizar(My.Forms.frm_Sangria_Suprimento)
            End If

            Select Case Codigo_Modelo_Impressora

                Case ModeloImpressora.Pririro 'ECF

                    ' On the ECF model, low paper aborts before barcode entry is enabled. The
                    ' other listed models run no checks.
                    If ImpressoraECF.VerificarEstado.Status = Pririro.Fiscal.ECF.StatusImpressora.InfoStatus.PouoPapel Then
                        lbl_Produto.Text = "Impressora Com Pouco Papel"
                        Exit Sub
                    End If


                Case ModeloImpressora.Schalter, ModeloImpressora.Epson, ModeloImpressora.ElginX5 'SWEDA/EP/DR700

                Case ModeloImpressora.Daruma 'DARUMA

                Case ModeloImpressora.Urano 'BEM

            End Select

            txt_Codigo_Barra.Enabled = True

            If txt_Codigo_Barra.Enabled Then
                txt_Codigo_Barra.Focus()
            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)

        End Try

    End Sub

End Class
