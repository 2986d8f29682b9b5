' Collects the customer's CPF, CNPJ or foreign id, name and address for the current sale, and
' publishes them to module-level sale variables and to frm_Principal.Dados_Lancamento_Importar.
' Load clears those variables, lays the form out by printer model and builds the lookup service.
' Validating the number box runs BuscarEntidade, which may offer to register a customer or ask the
' user to pick among duplicates; PopularCampos then copies the entity found into the boxes and the
' shared variables. Confirm strips the mask, checks length and check digits, re-masks, asks for
' confirmation and writes the result. Cancel and Escape fall back to Nr_CNPJ_Cliente_Padrao.
Imports Ninject

Public Class frm_Informar_CPF

    'variavel de conexão com BD
    Dim TbPesquisa As New ADODB.Recordset
    ''' <summary>
    ''' Created in Load and used by every BuscarEntidade call, so a lookup only works after Load has
    ''' run.
    ''' </summary>
    Dim _buscaEntidadeServico As Mivorio.Empresarial.Negocios.Cadastros.BuscaEntidadeServico
    ' The number last looked up: leaving the box again with it asks nothing again (under Mono the
    ' question's own box takes the focus, and giving it back raises Validating once more).
    Dim Nr_Buscado As String = ""

    ''' <summary>
    ''' Validates the boxes, writes the customer data to the sale variables and to frm_Principal,
    ''' then disposes the form. Every early Exit Sub keeps the form open.
    ''' </summary>
    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        Try
            ' Clearing these first means a failed validation or a "No" answer leaves them empty,
            ' discarding any values PopularCampos wrote earlier.
            Nr_CNPJ_Termina_Venda_Cupom = ""
            Nr_CNPJ_Inicia_Venda_Cupom = ""
            Informou_Nr_CNPJ_Termina_Venda_Cupom = ""
            Informou_Nr_CNPJ_Inicio_Venda_Cupom = ""

            'verificar se o nr cnpj foi informado
            If chkEstrangeiro.Checked = False Then


                ' A foreign customer may leave the number empty; any other customer must type one.
                If Trim(txt_NrCNPJ.Text) = "" Then
                    MsgBox("Número do CPF/CNPJ/IdEstrangeiro é Obrigatório.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    txt_NrCNPJ.Focus()
                    Exit Sub
                End If

                ' In SC the name is also required; the box is refilled from frm_Principal's
                ' customer label before focus returns to it.
                If frm_Principal.st_UF.Text = "SC" Then

                    If Trim(txt_Nome.Text) = "" Then
                        MsgBox("Nome do Cliente é Obrigatório.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        txt_Nome.Text = frm_Principal.lbl_Cliente.Text
                        txt_Nome.Focus()
                        Exit Sub
                    End If

                End If

            End If

            'retirar mascara de cpf/cnpj
            txt_NrCNPJ.Text = Replace(txt_NrCNPJ.Text, ".", "")
            txt_NrCNPJ.Text = Replace(txt_NrCNPJ.Text, "/", "")
            txt_NrCNPJ.Text = Replace(txt_NrCNPJ.Text, "-", "")

            ' Foreign ids skip the length and check-digit tests and keep their text minus ".", "/"
            ' and "-".
            If chkEstrangeiro.Checked = False Then

                ' Only 11 digits (CPF) or 14 digits (CNPJ) pass; for example, 12 digits shows the
                ' invalid message.
                If Len(txt_NrCNPJ.Text) <> 14 Then
                    If Len(txt_NrCNPJ.Text) <> 11 Then
                        MsgBox("O Número CPF/CNPJ Informado é inválido!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        txt_Nome.Focus()
                        Exit Sub
                    End If
                End If

                If Len(txt_NrCNPJ.Text) = 11 Then
                    ' A valid CPF is re-masked, for example 12345678901 becomes 123.456.789-01.
                    If CPF_VALIDO(txt_NrCNPJ.Text) Then
                        ' Mascara o CPF
                        txt_NrCNPJ.Text = Mid(txt_NrCNPJ.Text, 1, 3) & "." & Mid(txt_NrCNPJ.Text, 4, 3) & "." & Mid(txt_NrCNPJ.Text, 7, 3) & "-" & Mid(txt_NrCNPJ.Text, 10, 2)
                    Else
                        MsgBox("O Número " & txt_NrCNPJ.Text & " não é um CPF Válido.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        Exit Sub
                    End If

                ElseIf Len(txt_NrCNPJ.Text) = 14 Then
                    ' A valid CNPJ is re-masked, for example 12345678000195 becomes
                    ' 12.345.678/0001-95.
                    If Mivorio.Empresarial.Utilitarios.UtilitarioTexto.CnpjValido(txt_NrCNPJ.Text) = True Then
                        ' Mascara o CNPJ
                        txt_NrCNPJ.Text = Mid(txt_NrCNPJ.Text, 1, 2) & "." & Mid(txt_NrCNPJ.Text, 3, 3) & "." & Mid(txt_NrCNPJ.Text, 6, 3) & "/" & Mid(txt_NrCNPJ.Text, 9, 4) & "-" & Mid(txt_NrCNPJ.Text, 13, 2)
                    Else
                        MsgBox("O Número " & txt_NrCNPJ.Text & " não é um CNPJ Válido.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        Exit Sub
                    End If
                End If

            End If

            'perguntar se confirma ou permitir informar o cnpj correto
            If MsgBox("Confirma Nome: " & txt_Nome.Text & vbNewLine _
                       & vbNewLine & "CPF/CNPJ/IdEstrangeiro Número: " & txt_NrCNPJ.Text & vbNewLine _
                       & vbNewLine & "Endereço: " & txt_Endereco.Text & " ?",
                       MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbNo Then
                ' Answering No keeps the form open with both flags cleared, so the number can be
                ' corrected and confirmed again.
                X_Informou_Nr_CNPJ_Inicio_Venda_Cupom = False
                InformouCPFCNPJFinalVenda = False
                Exit Sub
            Else
                X_Informou_Nr_CNPJ_Inicio_Venda_Cupom = True
                InformouCPFCNPJFinalVenda = True

            End If


            'se esse modelo de impressora, ñ permite informar nome do cliente o mesmo deve ser a razão social da empresa
            Select Case Codigo_Modelo_Impressora

                ' For Nfce the flags follow the number box alone. A foreign customer confirmed
                ' with an empty box therefore ends with both flags False despite the Yes answer.
                Case ModeloImpressora.Nfce
                    If Trim(txt_NrCNPJ.Text) = "" Then
                        X_Informou_Nr_CNPJ_Inicio_Venda_Cupom = False
                        InformouCPFCNPJFinalVenda = False
                    Else
                        X_Informou_Nr_CNPJ_Inicio_Venda_Cupom = True
                        InformouCPFCNPJFinalVenda = True
                    End If

            End Select

            ' If the import data has no number, or a number different from the masked box text, it
            ' is rebuilt with the default client code. Otherwise it came from PopularCampos for
            ' this same number, so its entity code is kept.
            If frm_Principal.Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade Is Nothing OrElse Not frm_Principal.Dados_Lancamento_Importar.Nr_CPFCNPJ_Entidade.Equals(txt_NrCNPJ.Text) Then
                ' The default client code is read from the PDV configuration of the current
                ' Codigo_Empresa and Codigo_Filial.
                Dim codigoClientePadrao As String = retornarValorConsulta(Of String)(String.Format("SELECT CD_CLIENTE_PADRAO FROM TBL_PDV_CONFIGURACOES WHERE CD_EMPRESA = {0} AND CD_FILIAL = {1}", Codigo_Empresa, Codigo_Filial), Nothing, False)
                frm_Principal.Dados_Lancamento_Importar = New Dados_Importar_Cupom(txt_NrCNPJ.Text, txt_Nome.Text, txt_Endereco.Text, codigoClientePadrao, "Informar_CPF", chkEstrangeiro.Checked)

                Nr_CNPJ_Termina_Venda_Cupom = txt_NrCNPJ.Text
                Nr_CNPJ_Inicia_Venda_Cupom = txt_NrCNPJ.Text
                If frm_Principal.lbl_Cliente.Text <> txt_Nome.Text Then
                    frm_Principal.lbl_Cliente.Text = txt_Nome.Text
                End If
                If Ds_Endereco_Cliente <> txt_Endereco.Text Then
                    Ds_Endereco_Cliente = txt_Endereco.Text
                End If
            Else
                ' The entity code found by the lookup becomes the customer code on the main form.
                frm_Principal.txt_Cliente.Text = frm_Principal.Dados_Lancamento_Importar.Cd_Entidade
                frm_Principal.lbl_Cliente.Text = txt_Nome.Text
                Nr_CNPJ_Termina_Venda_Cupom = txt_NrCNPJ.Text
                Nr_CNPJ_Inicia_Venda_Cupom = txt_NrCNPJ.Text
                Ds_Endereco_Cliente = txt_Endereco.Text
            End If

            ' Both branches end here, so the main form always receives the confirmed name and
            ' address.
            frm_Principal.enderecoClienteCpf = txt_Endereco.Text
            frm_Principal.nomeClienteCpf = txt_Nome.Text

            Informou_Nr_CNPJ_Termina_Venda_Cupom = Nr_CNPJ_Termina_Venda_Cupom
            Informou_Nr_CNPJ_Inicio_Venda_Cupom = Nr_CNPJ_Inicia_Venda_Cupom

            ' The main form's product label returns to its idle text before this form is disposed.
            frm_Principal.lbl_Produto.Text = "Pronto."
            'fecha o formulario de informar cpf/cnpj
            Me.Dispose()
        Catch ex As Exception
            ' Errors are reported through Trata_Erros with the handler's name attached, and the
            ' form stays open.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


    Private Sub txt_Nome_GotFocus(sender As Object, e As EventArgs) Handles txt_Nome.GotFocus
        ComFocus(txt_Nome, "Nome do Cliente.", 0)
    End Sub

    Private Sub txt_Nome_LostFocus(sender As Object, e As EventArgs) Handles txt_Nome.LostFocus
        SemFocus(txt_Nome, 1)
    End Sub

    Private Sub txt_NrCNPJ_GotFocus(sender As Object, e As EventArgs) Handles txt_NrCNPJ.GotFocus
        ComFocus(txt_NrCNPJ, "Número do CNPJ/CPF.", 0)
    End Sub

    Private Sub txt_NrCNPJ_LostFocus(sender As Object, e As EventArgs) Handles txt_NrCNPJ.LostFocus
        SemFocus(txt_NrCNPJ, 1)
    End Sub

    ''' <summary>
    ''' Return is turned into Tab, which moves focus and so raises Validating. Only digits and
    ''' backspace are accepted from the keyboard; masked text reaches the box only when the code
    ''' sets it.
    ''' </summary>
    Private Sub txt_NrCNPJ_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrCNPJ.KeyPress
        Select Case e.KeyChar
            Case ChrW(Keys.Return)
                System.Windows.Forms.SendKeys.Send("{TAB}")
            Case "0"c To "9"c  ' aceita apenas números
                e.Handled = False
            Case ChrW(Keys.Back)
                e.Handled = False
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Cancel records the default client number as the sale's end number and clears both flags, so
    ''' the sale proceeds without a customer document.
    ''' </summary>
    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        Nr_CNPJ_Termina_Venda_Cupom = Nr_CNPJ_Cliente_Padrao
        X_Informou_Nr_CNPJ_Inicio_Venda_Cupom = False
        InformouCPFCNPJFinalVenda = False
        'fecha o formulario de informar cpf/cnpj
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Boxes are cleared and the recordset is released only when no end number was kept; closing
    ''' the recordset when State is 1 (open) comes first.
    ''' </summary>
    Private Sub frm_Informar_CPF_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If Nr_CNPJ_Termina_Venda_Cupom = "" Then
            txt_NrCNPJ.Text = ""
            txt_Nome.Text = ""
            txt_Endereco.Text = ""
            'variavel de conexão com BD
            If TbPesquisa.State = 1 Then TbPesquisa.Close()
            TbPesquisa = Nothing
        End If
    End Sub

    Private Sub frm_Informar_CPF_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' F5 opens the entity search only when the number box has focus, then moves focus to
            ' Confirm.
            If e.KeyCode = Keys.F5 Then
                'tecla F5 chamada da pesquisa
                If Me.ActiveControl.Name = "txt_NrCNPJ" Then
                    frm_Nome = Me.Name
                    Call Centra_Pesquisa(frm_PesqEntidades, "")
                    btn_Confirmar.Focus()
                End If
            ElseIf e.KeyCode = Keys.Escape Then
                'tecla esc sai do cadastro
                Nr_CNPJ_Termina_Venda_Cupom = Nr_CNPJ_Cliente_Padrao
                ' Escape does the same as Cancel.
                X_Informou_Nr_CNPJ_Inicio_Venda_Cupom = False
                InformouCPFCNPJFinalVenda = False
                'fecha o formulario de informar cpf/cnpj
                Me.Dispose()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


    Private Sub frm_Informar_CPF_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Try
            ' Every key typed on the form also goes through Enter_Tab.
            Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Informar_CPF_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each opening starts from empty sale variables and a fresh import object, so a previous
        ' sale's customer cannot carry over.
        Nr_CNPJ_Inicia_Venda_Cupom = ""
        Nr_CNPJ_Termina_Venda_Cupom = ""
        Informou_Nr_CNPJ_Inicio_Venda_Cupom = ""
        Informou_Nr_CNPJ_Termina_Venda_Cupom = ""
        'limpar dados do importador
        frm_Principal.Dados_Lancamento_Importar = New Dados_Importar_Cupom()

        X_Informou_Nr_CNPJ_Inicio_Venda_Cupom = False
        Select Case Codigo_Modelo_Impressora

            ' Nfce uses the short layout (height 140, buttons at y 50) with name and address
            ' hidden. Other models use the full layout (height 208, buttons at y 123).
            ' BuscarEntidade switches between these same two layouts.
            Case ModeloImpressora.Nfce
                Me.Size = New Size(618, 140)
                txt_Nome.Visible = False
                Label2.Visible = False
                txt_Endereco.Visible = False
                Label3.Visible = False
                btn_Confirmar.Location = New Point(242, 50)
                btn_Cancelar.Location = New Point(357, 50)
            Case Else
                Me.Size = New Size(618, 208)
                txt_Nome.Visible = True
                Label2.Visible = True
                txt_Endereco.Visible = True
                Label3.Visible = True
                btn_Confirmar.Location = New Point(242, 123)
                btn_Cancelar.Location = New Point(357, 123)
        End Select

        'variavel de conexão com BD
        TbPesquisa.ActiveConnection = CnBanco
        ' Client-side cursor on the shared CnBanco connection.
        TbPesquisa.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' The lookup service gets its database context from the IoC kernel.
        _buscaEntidadeServico = New Mivorio.Empresarial.Negocios.Cadastros.BuscaEntidadeServico(Mivorio.Empresarial.Negocios.IoC.Kernel.[Get](Of Mivorio.Empresarial.BD.BancoContexto)())
    End Sub

    Private Sub txt_Endereco_GotFocus(sender As Object, e As EventArgs) Handles txt_Endereco.GotFocus
        ComFocus(txt_Endereco, "Endereço do Cliente.", 0)
    End Sub

    Private Sub txt_Endereco_LostFocus(sender As Object, e As EventArgs) Handles txt_Endereco.LostFocus
        SemFocus(txt_Endereco, 1)
    End Sub


    ''' <summary>
    ''' Looks up the typed number when focus leaves the box. e.Cancel is never set, so focus always
    ''' leaves.
    ''' </summary>
    Private Sub txt_NrCNPJ_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NrCNPJ.Validating
        Try

            ' An empty box triggers no lookup.
            If String.IsNullOrWhiteSpace(txt_NrCNPJ.Text) Then
                Return
            End If

            ' The lookup runs only when FormatarCpfCnpj gives a numeric value for the typed text.
            If Not IsNumeric(nMivorio.Tools.Utilidades.FormatarCpfCnpj(txt_NrCNPJ.Text)) Then
                Return
            End If

            ' The typed text is recorded before the lookup, so leaving the box again with the same
            ' text skips the query and its questions.
            If txt_NrCNPJ.Text = Nr_Buscado Then Return
            Nr_Buscado = txt_NrCNPJ.Text

            frm_Principal.st_Status.Text = "Aguarde... Verificando CNPJ/CPF."
            ' DoEvents lets the status text paint before the blocking query.
            Application.DoEvents()

            Dim entidade = BuscarEntidade(txt_NrCNPJ.Text)
            PopularCampos(entidade)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first EntidadeLocalizacao for the document, or Nothing, and sets the layout as a
    ''' side effect. When the user picks among duplicates, it populates the fields itself and
    ''' returns Nothing, so the caller's PopularCampos does nothing.
    ''' </summary>
    Private Function BuscarEntidade(cpfCnpjIdEstrangeiro As String) As Object
        Dim novoCpfCnpj = nMivorio.Tools.Utilidades.FormatarCpfCnpj(cpfCnpjIdEstrangeiro)
        Dim entidadeLocalizacoes As List(Of Mivorio.Empresarial.Entities.PDV.EntidadeLocalizacao) = _buscaEntidadeServico.BuscaEnderecoEntidade(novoCpfCnpj)
        Dim existeEntidade = entidadeLocalizacoes.Any()

        ' With no match and a Yes answer, frm_Clientes opens with the document pre-filled, then
        ' the query is repeated. If the customer now exists, the short layout is used and the
        ' first match is returned. A No answer, or still no match, falls through to the full
        ' layout for manual entry.
        If Not existeEntidade = True AndAlso MsgBox(String.Format("NENHUM CLIENTE ENCONTRADO COM O DOCUMENTO INFORMADO!{0}DESEJA CADASTRAR O CLIENTE?", vbNewLine), MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbYes Then
            frm_Clientes.DocumentoInicial = novoCpfCnpj
            frm_Nome = Me.Name
            Call Centra_Pesquisa_Sem_Maximizar(frm_Clientes)

            entidadeLocalizacoes = _buscaEntidadeServico.BuscaEnderecoEntidade(novoCpfCnpj)
            existeEntidade = entidadeLocalizacoes.Any()

            If existeEntidade = True Then
                Me.Size = New Size(618, 140)
                txt_Nome.Visible = False
                Label2.Visible = False
                txt_Endereco.Visible = False
                Label3.Visible = False
                chkEstrangeiro.Visible = False

                btn_Confirmar.Location = New Point(242, 50)
                btn_Cancelar.Location = New Point(357, 50)
                Return entidadeLocalizacoes.FirstOrDefault()
            End If
        End If


        ' A found customer hides the manual fields, including the foreign checkbox; no match shows
        ' them.
        If existeEntidade = True Then
            Me.Size = New Size(618, 140)
        Else
            Me.Size = New Size(618, 208)
        End If

        txt_Nome.Visible = Not existeEntidade
        Label2.Visible = Not existeEntidade
        txt_Endereco.Visible = Not existeEntidade
        Label3.Visible = Not existeEntidade
        chkEstrangeiro.Visible = Not existeEntidade

        btn_Confirmar.Location = If(existeEntidade = True, New Point(242, 50), New Point(242, 123))
        btn_Cancelar.Location = If(existeEntidade = True, New Point(357, 50), New Point(357, 123))

        ' With two or more matches, the duplicates search runs and the chosen Codigo_Pesquisado is
        ' queried and populated here; the function then reaches Return Nothing.
        If entidadeLocalizacoes.Count > 1 Then
            MsgBox(String.Format("EXISTE MAIS QUE 01 CLIENTE COM O NÚMERO DE CNPF/CNPJ INFORMADO!{0}UMA NOVA PESQUISA SERÁ DISPONIBILIZADA PARA SELECIONAR O CLIENTE.", vbNewLine), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, My.Application.Info.Title)
            frm_Nome = Me.Name
            Call Centra_Pesquisa_Sem_Maximizar(frm_PesqEntidades_CPFCNPJ_Duplicados)
            entidadeLocalizacoes = _buscaEntidadeServico.BuscaEnderecoEntidade(CStr(Codigo_Pesquisado))
            ' Reset so a later lookup cannot reuse the chosen code.
            Codigo_Pesquisado = 0
            PopularCampos(entidadeLocalizacoes.FirstOrDefault())
            btn_Confirmar.Focus()
            frm_Principal.st_Status.Text = "Pronto."
        Else
            ' With zero matches FirstOrDefault gives Nothing, and PopularCampos then leaves the
            ' boxes as typed.
            Return entidadeLocalizacoes.FirstOrDefault()
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Copies the entity into the boxes and the sale variables, and rebuilds the import object with
    ''' the entity's own code. btn_Confirmar compares against that import object to decide whether
    ''' to keep the code. A Nothing entity changes nothing.
    ''' </summary>
    Private Sub PopularCampos(ByVal entidade As Mivorio.Empresarial.Entities.PDV.EntidadeLocalizacao)
        If Not IsNothing(entidade) Then
            txt_NrCNPJ.Text = entidade.CpfCnpj
            txt_Nome.Text = entidade.Nome
            txt_Endereco.Text = String.Format("{0} {1}", entidade.Endereco, entidade.Bairro)
            DS_UF_Entidade = entidade.Uf
            ' The global receives the street only, while the box shows street and district.
            ' Confirm later overwrites the global with the box text.
            Ds_Endereco_Cliente = entidade.Endereco
            Nr_CNPJ_Termina_Venda_Cupom = entidade.CpfCnpj
            ' A UF of "EX" marks the customer as foreign.
            chkEstrangeiro.Checked = (entidade.Uf = "EX")
            Nr_CNPJ_Inicia_Venda_Cupom = Nr_CNPJ_Termina_Venda_Cupom
            Informou_Nr_CNPJ_Termina_Venda_Cupom = Nr_CNPJ_Termina_Venda_Cupom
            Informou_Nr_CNPJ_Inicio_Venda_Cupom = Nr_CNPJ_Inicia_Venda_Cupom
            frm_Principal.Dados_Lancamento_Importar = New Dados_Importar_Cupom(entidade.CpfCnpj, entidade.Nome, String.Format("{0} {1}", entidade.Endereco, entidade.Bairro), entidade.Codigo.ToString(), "INFORMAR_CPF", chkEstrangeiro.Checked)
            btn_Confirmar.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as Validating, but keyed by Codigo_Pesquisado rather than the typed number.
    ''' </summary>
    Private Sub Localizar()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()

            Dim entidade = BuscarEntidade(CStr(Codigo_Pesquisado))
            PopularCampos(entidade)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cliente_Click(sender As Object, e As EventArgs) Handles btn_Cliente.Click
        Try
            frm_Nome = Me.Name
            ' Opens the entity search, passing "frm_Clientes" and this form's name through
            ' frm_Nome.
            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
