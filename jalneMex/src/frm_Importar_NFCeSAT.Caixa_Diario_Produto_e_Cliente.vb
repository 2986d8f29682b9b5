' Turns an imported NFC-e or CF-e sale into database records: the buyer becomes an entity, each
' item becomes a material, and each payment becomes a daily cash entry. CarregarCliente returns a
' Cliente, which is the kind of object GravarLancamentoDiario takes for the entry's entity code.
' GetCodigoMaterial finds a material with RetornarMaterial, creates one with CriarMaterial when
' allowed, and returns the result through RetornarProduto. The methods share the connection
' CnBanco, the query string SqlPesq, the printer settings in impressoraStr and several form
' controls, so those must be set before the methods run.
Imports System.ComponentModel
Imports nMivorio_NFe
Imports Mivorio.Empresarial.Repositorio.Materiais
Imports Mivorio.Empresarial.Entities.Materiais

Partial Public Class frm_Importar_NFCeSAT
    Inherits System.Windows.Forms.Form

#Region "Declarações"

#End Region

#Region "Rotinas de Lançamento no Caixa Diário"


    ''' <summary>
    ''' Maps a payment code from the document to the payment type whose NR_TIPO_PADRAO_IMPORTACAO
    ''' matches it. tpag is formatted into the SQL as a plain number, and -1 is passed to
    ''' RetornarValorConsulta with the query.
    ''' </summary>
    Private Function BuscarTipoFormaPagamento(tpag As Integer) As Integer
        Return RetornarValorConsulta(Of Integer)(String.Format("SELECT CD_TIPO_PAGAMENTO FROM TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE NR_TIPO_PADRAO_IMPORTACAO = {0}", tpag), -1, False)
    End Function


    ''' <summary>
    ''' Writes one credit row for payment p, with VL_ENTRADA set to p.vPag and VL_SAIDA to 0, then
    ''' posts it to the accounts through SP_CONTABIL_CONTABILIZAR. Errors are rethrown to the caller
    ''' rather than reported here.
    ''' </summary>
    Private Sub GravarLancamentoDiario(ByVal PdvCodigoGerado As Integer, ide As ide, clienteStr As Cliente, p As [pag], Dt_Lancamento As Date, total As total)
        Dim RsAux As New ADODB.Recordset
        Try
            RsAux.ActiveConnection = CnBanco
            RsAux.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            If RsAux.State = 1 Then RsAux.Close()

            ' No entry has CD_LANCAMENTO 0: the query only provides a recordset to add to.
            SqlPesq = "SELECT * FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE (CD_LANCAMENTO = 0)"
            ' Cursor type 2 and lock type 2 (dynamic, pessimistic) on a client-side cursor give an
            ' updatable recordset that accepts AddNew and Update.
            RsAux.Open(SqlPesq, , 2, 2)

            st_Status.Text = "Aguarde... Gravando Caixa Diário do Cupom-Fiscal - " & ide.nNF
            ' DoEvents lets the status label repaint while the import is still running.
            Application.DoEvents()

            ' Each payment is added as a new row.
            If RsAux.RecordCount <= 0 Then
                RsAux.AddNew()
            End If

            ' Company, branch, account, history and ledger account come from the printer settings
            ' in impressoraStr, not from the document.
            RsAux.Fields("CD_ENTIDADE").Value = clienteStr.Codigo
            RsAux.Fields("CD_EMPRESA").Value = impressoraStr.Empresa
            RsAux.Fields("CD_FILIAL").Value = impressoraStr.Filial
            RsAux.Fields("CD_CONTA_CORRENTE").Value = impressoraStr.ContaCorrente
            RsAux.Fields("CD_PDV").Value = PdvCodigoGerado
            RsAux.Fields("CD_USUARIO").Value = Variaveis.Codigo_Usuario
            RsAux.Fields("CD_USUARIOAT").Value = Variaveis.Codigo_Usuario
            RsAux.Fields("CD_HISTORICO").Value = impressoraStr.Historico
            RsAux.Fields("CD_CONTA_ENTRADA").Value = impressoraStr.ContaContabil
            RsAux.Fields("DT_LANCAMENTO").Value = Dt_Lancamento
            RsAux.Fields("DT_CONTABIL").Value = Dt_Lancamento
            ' Registration and update dates use server time, not the local clock.
            RsAux.Fields("DT_CADASTRO").Value = Busca_DataHora_Servidor(4)
            RsAux.Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
            ' The text comes from lbl_FormaPagamento, so the label must already show this
            ' payment's form when the method is called.
            RsAux.Fields("DS_REFERENTE").Value = lbl_FormaPagamento.Text.ToUpper & " -  Importação Dados via Importação NFCe/CFe"
            RsAux.Fields("NR_DOCUMENTO").Value = ide.nNF
            RsAux.Fields("DS_OBS").Value = lbl_FormaPagamento.Text.ToUpper & " - Importação Dados via Importação NFCe/CFe"

            RsAux.Fields("VL_ENTRADA").Value = p.vPag
            RsAux.Fields("VL_SAIDA").Value = 0

            RsAux.Fields("CD_STATUS_INTEGRACAO_MIVORIO").Value = 0
            ' After Update, the client cursor holds the CD_LANCAMENTO the database generated,
            ' which the posting call below reads.
            RsAux.Update()

            '---------------------------------------------------------------------------
            'Efetua contabilizacao da conta corrente
            '---------------------------------------------------------------------------
            CnBanco.Execute(String.Format("SP_CONTABIL_CONTABILIZAR {0}, 3, {1}, 1, 1", RsAux.Fields("CD_LANCAMENTO").Value, Variaveis.Codigo_Filial))

            If RsAux.State = 1 Then RsAux.Close()
        Catch ex As Exception
            ' Throw keeps the original stack trace; the Finally block still cleans up.
            Throw
        Finally
            If RsAux.State = 1 Then
                ' If a failure happened between AddNew and Update, the pending row is cancelled so
                ' Close does not raise a second error.
                If RsAux.EditMode <> ADODB.EditModeEnum.adEditNone Then RsAux.CancelUpdate()
                RsAux.Close()
            End If
        End Try
    End Sub

#End Region

#Region "Carregar Produto"

    ''' <summary>
    ''' Returns the matching material as a Produto. When no material matches and auto-registration
    ''' is selected, it creates and saves one first. Otherwise it returns an empty Produto, which is
    ''' also what an error leaves after Trata_Erros reports it.
    ''' </summary>
    Private Function GetCodigoMaterial(prodDet As Object) As Produto

        Dim produtoStr As New Produto


        Try

            Dim material As Material = RetornarMaterial(prodDet)

            If Not IsNothing(material) Then

                Return RetornarProduto(material, prodDet)

            Else

                ' Index 1 of cmb_CadastraProduto means the product should be registered; any other
                ' choice leaves produtoStr blank.
                If cmb_CadastraProduto.SelectedIndex = 1 Then

                    material = CriarMaterial(prodDet)

                    ' The material is saved before the Produto is built, so the returned code
                    ' refers to a stored row.
                    _materialRepositorio.GravarMaterial(material)

                    produtoStr = RetornarProduto(material, prodDet)

                End If

            End If


        Catch ex As Exception

            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)

        End Try

        Return produtoStr

    End Function

    ''' <summary>
    ''' Builds a new active, non-service material from the item. Its code is the current maximum
    ''' CD_MATERIAL plus one, so a maximum of 150 gives 151. The subgroup and item type come from
    ''' the text boxes and the unit from uCom. Both the barcode and the import code are set to cEAN,
    ''' and every date is set to server time.
    ''' </summary>
    Private Function CriarMaterial(prodDet As Object) As Material

        Return (New Material() With {
              .CodigoUsuario = Variaveis.Codigo_Usuario,
              .CodigoUsuarioAt = Variaveis.Codigo_Usuario,
              .CodigoUnidade = BuscarCodigoUnidade(prodDet.uCom),
              .Descricao = prodDet.xProd,
              .DescricaoNf = prodDet.xProd,
              .CodigoSubgrupo = txt_SubGrupo.Text,
              .CodigoTipoItem = txt_Tipo_Item.Text,
              .CodigoGenero = 99,
              .DataAtualizacao = Busca_DataHora_Servidor(4),
              .DataUltimaCompra = Busca_DataHora_Servidor(4),
              .DataCadastro = Busca_DataHora_Servidor(4),
              .DataUltimaVenda = Busca_DataHora_Servidor(4),
              .SituacaoTriburarioEcf = "N",
              .CodigoImportacao = prodDet.cEAN,
              .CodigoCodigoBarra = prodDet.cEAN,
              .Servico = False,
              .Ativo = True,
              .CodigoMaterial = CInt(Busca_MaxItem("CD_MATERIAL", "TBL_MATERIAIS", "") + 1)})

    End Function

    ''' <summary>
    ''' Tries the lookups in order: cEAN as a barcode, then a long cProd as a barcode, then cProd as
    ''' an identification code, then the description. It returns Nothing when all four miss.
    ''' </summary>
    Private Function RetornarMaterial(ByVal prodDet As Object) As Material

        Dim material As Material

        ' A non-numeric cEAN, such as "SEM GTIN", is never looked up.
        If IsNumeric(prodDet.cEAN) Then
            material = _materialRepositorio.BuscarMaterialPorCodigoBarra(prodDet.cEAN)
        End If

        ' A numeric cProd of 10 or more digits is treated as a barcode and replaces the cEAN
        ' result when it finds a material, e.g. "7891234567890"; shorter codes like "12345" go to the
        ' identification-code lookup.
        If IsNumeric(prodDet.cProd) AndAlso prodDet.cProd.ToString.Length >= 10 Then
            Dim materialCodigoBarra As Material = _materialRepositorio.BuscarMaterialPorCodigoBarra(prodDet.cProd)
            If Not IsNothing(materialCodigoBarra) Then material = materialCodigoBarra
        End If

        ' Runs only when neither barcode lookup found anything. The code found by identification
        ' is then loaded with BuscarMaterial.
        If IsNumeric(prodDet.cProd) AndAlso IsNothing(material) Then
            Dim materialCodigo As Integer = _materialRepositorio.ObterCodigoMaterialPorCodigoIdentificacao(prodDet.cProd)
            material = _materialRepositorio.BuscarMaterial(materialCodigo)
        End If

        ' The description is the last resort.
        If IsNothing(material) Then
            material = _materialRepositorio.BuscarMaterialPorDescricao(prodDet.xProd)
        End If


        Return material

    End Function

    ''' <summary>
    ''' Single quotes in the abbreviation are doubled and Nothing becomes "". An empty or missing
    ''' result falls back to unit 1, so an unknown "XYZ" yields 1.
    ''' </summary>
    Public Function BuscarCodigoUnidade(abreviatura As String) As Integer
        Dim codigo As String = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_UNIDADE", "TBL_MATERIAIS_UNIDADE", $"DS_ABREVIATURA = '{If(abreviatura, "").Replace("'", "''")}'", "")
        Return CInt(If(IsNothing(codigo) OrElse String.IsNullOrWhiteSpace(codigo), 1, codigo))
    End Function

    ''' <summary>
    ''' Copies the material's code, description, unit and service flag. The nature of operation is
    ''' chosen from the item's CFOP.
    ''' </summary>
    Private Function RetornarProduto(ByVal material As Material, ByVal prodDet As Object) As Produto

        Dim ret As New Produto
        ret.Codigo = material.CodigoMaterial
        ret.Descricao = material.Descricao
        ret.UnidadeCodigo = material.CodigoUnidade
        ' The unit abbreviation is read again from the repository using the material's unit code.
        ret.UnidadeDescricao = _materialRepositorio.ObterMaterialUnidade(material.CodigoUnidade).Abreviatura
        ret.Servico = material.Servico

        ' CFOP 5405 or 6405 takes the ST nature fields; any other CFOP, such as "5102", takes the
        ' ordinary ones.
        If prodDet.CFOP = "5405" Or prodDet.CFOP = "6405" Then
            ret.NaturezaCodigo = txt_Natureza_ST.Text
            ret.NaturezaDescricao = lbl_Natureza_ST.Text
        Else
            ret.NaturezaCodigo = txt_Natureza.Text
            ret.NaturezaDescricao = lbl_Natureza.Text
        End If

        Return ret

    End Function

#End Region

#Region "CarregarCliente"

    ''' <summary>
    ''' Finds the branch of the printer typed in txt_Impressora, then that branch's default client.
    ''' Val turns non-numeric text into 0, and 0 is passed as the fallback for both queries.
    ''' </summary>
    Private Function ObterClientePadraoEcf() As Integer

        Dim filial = RetornarValorConsulta(Of Integer)($"SELECT CD_FILIAL FROM TBL_PDV_IMPRESSORAS WHERE CD_IMPRESSORA = {CLng(Val(txt_Impressora.Text))}", 0, False)
        Return RetornarValorConsulta(Of Integer)($"SELECT CD_CLIENTE_PADRAO FROM TBL_PDV_CONFIGURACOES WHERE CD_FILIAL = {filial}", 0, False)

    End Function


    ''' <summary>
    ''' Formats the buyer's CPF or CNPJ, looks the entity up, and registers a new entity for an
    ''' NFC-e that has an address. When neither is possible, it falls back to a default or typed
    ''' entity. Errors are reported and the Cliente is returned as filled so far.
    ''' </summary>
    Private Function CarregarCliente(dest As Object, xmlNfce As Boolean) As Cliente

        Dim clienteStr As New Cliente
        Dim RsPesq As New ADODB.Recordset

        Try
            Dim strCnpjCPF As String = String.Empty
            ' The CNPJ mask uses A (letter or digit) positions, while the CPF mask accepts digits
            ' only.
            Dim maskTextCnpj = New MaskedTextProvider("AA\.AAA\.AAA\/AAAA\-AA")
            Dim maskTextCpf = New MaskedTextProvider("999\.999\.999\-99")

            If Not dest Is Nothing Then


                'se é do tipo cupom fiscal
                If dest.GetType().Name = "CFeInfCFeDest" Then
                    If (dest.numDoc <> Nothing) Then
                        ' A CF-e carries one numDoc. More than 11 characters is treated as a CNPJ,
                        ' so "12345678000190" becomes "12.345.678/0001-90"; 11 digits such as
                        ' "12345678901" become "123.456.789-01".
                        If dest.numDoc.Length > 11 Then
                            maskTextCnpj.Set(Trim(dest.numDoc))
                            strCnpjCPF = maskTextCnpj.ToString()
                        Else
                            maskTextCpf.Set(Trim(dest.numDoc))
                            strCnpjCPF = maskTextCpf.ToString()
                        End If
                    End If
                Else
                    'se é do tipo Xml Nfce
                    If (dest.CNPJ <> Nothing) Then
                        maskTextCnpj.Set(Trim(dest.CNPJ))
                        strCnpjCPF = maskTextCnpj.ToString()
                    ElseIf (dest.CPF <> Nothing) Then
                        maskTextCpf.Set(Trim(dest.CPF))
                        strCnpjCPF = maskTextCpf.ToString()
                    End If
                End If

            End If

            SqlPesq = String.Empty

            'Procuro o CPF / CNPJ válido informado no XML pressupondo que o CNPJ é válido
            If Trim(strCnpjCPF).Length >= 11 Then
                SqlPesq = "SELECT * FROM DBO.TBL_ENTIDADES WHERE NR_CPFCNPJ = " & "'" & strCnpjCPF.Replace("'", "''") & "'"

                ' When the document number is not registered, the query is kept only for an NFC-e
                ' with an address, which can then be registered below.
                If Funcoes.Busca_Campo_Tabela(Me.Name, "CD_ENTIDADE", "TBL_ENTIDADES", "NR_CPFCNPJ = " & "'" & strCnpjCPF.Replace("'", "''") & "'", "") = "" Then
                    If dest.GetType().Name = "CFeInfCFeDest" Then
                        'Cfe não tem mais endereco no xml, o cliente não pode ser cadastrado
                        SqlPesq = String.Empty
                    Else
                        If dest.enderDest Is Nothing Then
                            SqlPesq = String.Empty
                        End If
                    End If
                End If
            End If

            'Se não encontrou o CNPJ / CPF valido ou n0o encontrou o cadastro
            If SqlPesq = "" Then
                ' Fallback: payment type index 0 uses the branch's default client; any other index
                ' uses the entity code typed in txt_Entidade.
                SqlPesq = "SELECT * FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & If(cmbTipoPagamento.SelectedIndex = 0, ObterClientePadraoEcf(), CLng(Val(txt_Entidade.Text)))
            End If

            RsPesq.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            RsPesq.ActiveConnection = CnBanco

            If RsPesq.State = 1 Then RsPesq.Close()

            RsPesq.Open(SqlPesq, , 2, 2)

            If RsPesq.RecordCount > 0 Then
                clienteStr.Codigo = RsPesq.Fields("CD_ENTIDADE").Value
                ' The formatted number from the XML is kept when it has at least 11 characters;
                ' otherwise the stored value is used. IIf evaluates both arguments.
                clienteStr.CnpjCpf = CStr(IIf(strCnpjCPF.Length >= 11, strCnpjCPF, RsPesq.Fields("NR_CPFCNPJ").Value))
                clienteStr.Nome = RsPesq.Fields("DS_ENTIDADE").Value
                clienteStr.Endereco = RsPesq.Fields("DS_ENDERECO").Value
            ElseIf xmlNfce AndAlso Not dest.enderDest Is Nothing Then
                RsPesq.AddNew()
                ' The city is matched by comparing the municipality code cMun against CD_RAIS.
                RsPesq.Fields("CD_CIDADE").Value = Funcoes.Busca_Campo_Tabela(Me.Name, "CD_CIDADE", "TBL_ENDERECO_CIDADES", "CD_RAIS = " & CLng(Val(dest.enderDest.cMun)), "")
                RsPesq.Fields("CD_USUARIO").Value = Variaveis.Codigo_Usuario
                RsPesq.Fields("CD_USUARIOAT").Value = Variaveis.Codigo_Usuario
                RsPesq.Fields("DS_ENTIDADE").Value = dest.xNome
                RsPesq.Fields("DS_FANTASIA").Value = dest.xNome
                RsPesq.Fields("DS_ENDERECO").Value = dest.enderDest.xLgr
                RsPesq.Fields("DS_COMPLEMENTO").Value = dest.enderDest.xCpl
                RsPesq.Fields("NR_NUMERO").Value = dest.enderDest.nro
                RsPesq.Fields("DS_BAIRRO").Value = dest.enderDest.xBairro

                RsPesq.Fields("NR_CEP").Value = dest.enderDest.CEP
                RsPesq.Fields("NR_CPFCNPJ").Value = strCnpjCPF
                RsPesq.Fields("NR_IE").Value = dest.IE
                RsPesq.Fields("NR_IE_SUFRAMA").Value = dest.ISUF
                RsPesq.Fields("CD_FILIAL").Value = Variaveis.Codigo_Filial

                RsPesq.Fields("X_CLIENTE").Value = 1
                RsPesq.Update()

                ' Update has filled in the generated CD_ENTIDADE, which is read back here.
                clienteStr.Codigo = RsPesq.Fields("CD_ENTIDADE").Value
                clienteStr.CnpjCpf = RsPesq.Fields("NR_CPFCNPJ").Value
                clienteStr.Nome = RsPesq.Fields("DS_ENTIDADE").Value
                clienteStr.Endereco = RsPesq.Fields("DS_ENDERECO").Value
            Else
                ' Only the code is set in this case; name, document and address stay empty.
                clienteStr.Codigo = ObterClientePadraoEcf() 'cliente padrão
            End If

            RsPesq.Close()
            ' Clearing the reference makes the Finally block skip this recordset.
            RsPesq = Nothing

        Catch ex As Exception
            Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        Finally
            If RsPesq IsNot Nothing AndAlso RsPesq.State = 1 Then
                If RsPesq.EditMode <> ADODB.EditModeEnum.adEditNone Then RsPesq.CancelUpdate()
                RsPesq.Close()
            End If
        End Try

        Return clienteStr

    End Function

#End Region

End Class
