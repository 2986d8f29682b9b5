' Code-behind for the item grid of a miscellaneous note: it opens and closes the item and totals
' recordsets, maps function keys to the form's actions, guards closing with an unsaved-record
' prompt, and checks each item's unit price against a minimum sale value. Shown loads permissions,
' the document type's flags and the system, billing and entity settings before Novo(0) clears the
' screen and the header and totals are loaded. Get_Valor_Minimo_Venda and the close handlers share
' the ErrorProvider on frm_Principal. Those shared flags (X_Autorizou_Credito, Codigo_Pesquisado,
' frm_Chamou) link this form to frm_Autoriza_Credito and to the caller.
Imports nMivorio.TabOrder
Imports System.Windows.Forms
Imports System.Data.Common
Imports System.Data
Imports ADODB
Imports TalneTix.Controller
Imports TalneTix.Repositorio
Imports nMivorio.Empresarial.Bibliotecas
Imports TalneTix.Negocios

Partial Public Class frm_Outras_Notas_Itens
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the price may stand. It returns False when the price is below the minimum
    ''' and either authorization or a reason is missing. If an exception is caught, no Return runs,
    ''' so the Boolean default False is returned.
    ''' </summary>
    Private Function Get_Valor_Minimo_Venda() As Boolean

        Try

            Formata_Campos()

            ' A non-numeric product code skips the whole check, including Conversao_Unidade.
            If IsNumeric(txt_Produto.Text) = False Then
                Return True
            End If

            '1ºPasso - Verificar se o Valor de Venda é Menor que o Minimo Permitido
            If Verifica_Valor_Minimo(txt_Produto.Text, txt_VlUnitario.Text - txt_VlDesconto.Text / txt_NrQuantidade.Text, 0, frm_Outras_Notas.txt_Carteira.Text, frm_Outras_Notas.txt_FrPagto.Text, False, 0) = False Then
                ' Tags the caller before frm_Autoriza_Credito is opened, and X_Autorizou_Credito
                ' is then read as its outcome.
                frm_Chamou = Name & "_Valor_Minimo_Venda"
                Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                If X_Autorizou_Credito = False Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "Valor de Venda Informado Menor que o Minimo Permitido.")
                Else
                    Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
                End If

                ' The reason box is shown whether or not the price was authorized, and it is
                ' flagged while empty.
                txt_Motivo_VlUnitario.Visible = True
                lab_Motivo_VlUnitario.Visible = True
                If Trim(txt_Motivo_VlUnitario.Text) = "" Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "Informe o Motivo do Valor ser Abaixo do Mínimo Permitido.")
                Else
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
                End If

                If txt_Motivo_VlUnitario.Visible = True Then
                    txt_Motivo_VlUnitario.Focus()
                End If

                ' Both an authorization and a non-blank reason are required. On this False path,
                ' X_Autorizou_Credito is not reset.
                If X_Autorizou_Credito = False Or Trim(txt_Motivo_VlUnitario.Text) = "" Then
                    Return False
                End If

            Else
                ' The price is at or above the minimum, so the reason box is emptied, hidden and
                ' cleared of errors.
                txt_Motivo_VlUnitario.Text = ""
                txt_Motivo_VlUnitario.Visible = False
                lab_Motivo_VlUnitario.Visible = False

                Provider_Erro(frm_Principal.ErrorProvider, txt_VlUnitario, "")
                Provider_Erro(frm_Principal.ErrorProvider, txt_Motivo_VlUnitario, "")
            End If

            ' Resets the authorization so the next item starts unauthorized.
            X_Autorizou_Credito = False

            '2ºPasso - Colocar um Valor Venda de Varejo se a Unidade for Fechada.
            Conversao_Unidade()

            Return True

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Function

    Private Sub frm_Outras_Notas_Itens_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try

            ' A State of 1 is ADO's open state; only open recordsets are closed, because closing a
            ' closed one raises an error.
            If TbNotaEmitidaItens.State = 1 Then
                TbNotaEmitidaItens.Close()
            End If
            TbNotaEmitidaItens = Nothing

            If TbNotaEmitida_Total.State = 1 Then
                TbNotaEmitida_Total.Close()
            End If
            TbNotaEmitida_Total = Nothing

            If TbPermissoes.State = 1 Then
                TbPermissoes.Close()
            End If
            TbPermissoes = Nothing

            Libera_Form(Me)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Outras_Notas_Itens_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try

            ' Each shortcut acts only when Shift is not held, since e.Shift = 0 compares the
            ' Boolean with False. Each branch exits after its action, so at most one action runs
            ' per key.
            If e.KeyCode = Cd_Novo And e.Shift = 0 Then

                e.Handled = False
                Novo(0)

                If txt_Produto.Enabled = True Then
                    txt_Produto.Focus()
                End If

                Exit Sub

            ElseIf e.KeyCode = Cd_Salvar And e.Shift = 0 Then

                e.Handled = False
                Gravar(0)

                Exit Sub

            ElseIf e.KeyCode = Cd_Imprimir And e.Shift = 0 Then

                e.Handled = False
                Relatorio()

                Exit Sub

            ElseIf e.KeyCode = Cd_Editar And e.Shift = 0 Then

                e.Handled = False
                Alterar()

                Exit Sub

            ElseIf e.KeyCode = Cd_Excluir And e.Shift = 0 Then

                e.Handled = False
                Excluir()

                Exit Sub

            ElseIf e.KeyCode = Cd_Cancelar And e.Shift = 0 Then

                ' Focus is moved to the product box before Cancelar runs.
                e.Handled = False
                If txt_Produto.Enabled = True Then
                    txt_Produto.Focus()
                End If

                Cancelar()

                Exit Sub

            ElseIf e.KeyCode = Cd_InfoTab And e.Shift = 0 Then

                e.Handled = False
                Informacao_Tabelas(Me, "TBL_NOTAS_EMITIDAS_ITENS", "SEL_NOTAS_EMITIDAS_ITENS")

                Exit Sub

            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then

                e.Handled = False
                Me.Close()

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Outras_Notas_Itens_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        Try

            ' Every key pressed on the form is passed to Enter_Tab.
            Enter_Tab(Me, e)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub frm_Outras_Notas_Itens_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Try

            ' Permissions are loaded first; FormClosing later reads X_Alterar from TbPermissoes.
            Get_Permissao_Usuario(TbPermissoes, Me)

            Dicas_BarraMenu(Me, bar_Menu)
            Alinha_Header()
            Carrega_Imagens()

            Carrega_Configuracoes_Formulario(Me)

            Cria_TxtFoco(Me)

            ' Both recordsets are bound to CnBanco with client-side cursors here, before Novo,
            ' Carrega_Dados_Cabecalho or Carrega_Totais_Itens use them.
            TbNotaEmitidaItens.ActiveConnection = CnBanco
            TbNotaEmitidaItens.CursorLocation = CursorLocationEnum.adUseClient

            TbNotaEmitida_Total.ActiveConnection = CnBanco
            TbNotaEmitida_Total.CursorLocation = CursorLocationEnum.adUseClient

            ' CLng throws on a blank or non-numeric document type, and the catch below then ends
            ' the rest of the setup.
            Dim Cd_TipoDoc As Long = CLng(frm_Outras_Notas.txt_TipoDoc.Text)

            ' Five flags come from the same TBL_TIPO_DOCUMENTOS row, one query each, filtered by
            ' the document type code.
            Cod_Operacao = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "CD_OPERACAO", "TBL_TIPO_DOCUMENTOS", "CD_TIPODOCUMENTO = " & Cd_TipoDoc.ToString(), "", "", False)
            X_Usa_Grade_Tributaria = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "X_UTILIZA_GRADE_TRIBUTARIA", "TBL_TIPO_DOCUMENTOS", "CD_TIPODOCUMENTO = " & Cd_TipoDoc.ToString(), "", "", False)
            X_Altera_Valor_Total_Item = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "X_ALTERAR_VALOR_TOTAL_ITEM", "TBL_TIPO_DOCUMENTOS", "CD_TIPODOCUMENTO = " & Cd_TipoDoc.ToString(), "", "", False)
            X_Bloquear_Edicao_Dados = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "X_BLOQUEAR_EDICAO_DADOS", "TBL_TIPO_DOCUMENTOS", "CD_TIPODOCUMENTO = " & Cd_TipoDoc.ToString(), "", "", False)
            X_Utiliza_Abreviatura_Un_Conversao = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "X_UTILIZA_ABREVIATURA_UNIDADE_CONVERSAO", "TBL_TIPO_DOCUMENTOS", "CD_TIPODOCUMENTO = " & Cd_TipoDoc.ToString(), "", "", False)

            Carrega_Configuracoes_Filial()
            Carrega_Configuracoes_Empresa()
            Carrega_Configuracoes_Usuario()

            X_Preco_Venda_Custo_Medio = Get_Vender_Preco_Custo_Medio_Entidade(frm_Outras_Notas.txt_Entidade.Text)

            Dim TabelaConfigPadrao As DataSet = New DataSet
            TabelaConfigPadrao = Get_Configuracoes_Padrao_Sistema()
            ' The settings are read only when the dataset has a table and at least one row;
            ' otherwise the flags keep their previous values.
            If TabelaConfigPadrao.Tables.Count > 0 Then
                If TabelaConfigPadrao.Tables(0).Rows.Count > 0 Then
                    X_Cod_Identificacao_OBS = TabelaConfigPadrao.Tables(0).Rows(0)("X_IDENTIFICACAO_MATERIAL_OBS").ToString
                    X_Pesquisa_Cod_Identificacao_Vinculado = TabelaConfigPadrao.Tables(0).Rows(0)("X_PESQUISA_CODIGO_IDENTIFICACAO_VINCULADOS").ToString
                End If
            End If

            Dim TabelaConfigFaturamento As DataSet = New DataSet
            TabelaConfigFaturamento = Get_Configuracoes_Faturamento()
            If TabelaConfigFaturamento.Tables.Count > 0 Then
                If TabelaConfigFaturamento.Tables(0).Rows.Count > 0 Then
                    X_Gerar_Observacao_Regra_Automatico = TabelaConfigFaturamento.Tables(0).Rows(0)("X_GERAR_OBSERVACAO_REGRA_AUTOMATICO").ToString
                End If
            End If

            ' Clears the entry fields before the header and totals are loaded from the parent
            ' note.
            Novo(0)

            Carrega_Dados_Cabecalho()

            Carrega_Totais_Itens()

            Me.WindowState = FormWindowState.Maximized

            ' A positive code passed in by a caller tagged "CHAMOU_CADASTRO" takes priority.
            ' Otherwise, status 2 or 99 or a document type that blocks editing sets
            ' Codigo_Pesquisado to 1 and calls Localizar. Only the status case also disables the
            ' stock-nature update button.
            If frm_Nome = "CHAMOU_CADASTRO" AndAlso Codigo_Pesquisado > 0 Then

                Localizar()

            ElseIf frm_Outras_Notas.ed_Status.Text = 2 Or frm_Outras_Notas.ed_Status.Text = 99 Then

                btn_Atualizar_Natureza_Estoque.Enabled = False

                Codigo_Pesquisado = 1
                Localizar()

            ElseIf X_Bloquear_Edicao_Dados = True Then

                Codigo_Pesquisado = 1
                Localizar()

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' All setup happens in the Shown handler; Load does nothing.
    ''' </summary>
    Private Sub frm_Outras_Notas_Itens_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub frm_Outras_Notas_Itens_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try

            ' The close checks run only for users allowed to alter records. A disabled btn_Editar
            ' is taken to mean the record has not been saved.
            If TbPermissoes!X_Alterar = True Then
                If btn_Editar.Enabled = False Then

                    ' OkCancel (1) Or YesNoCancel (3) gives 3, so the box shows Yes, No and
                    ' Cancel, and DefaultButton3 makes Cancel the default.
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?", MsgBoxStyle.OkCancel Or _
                         MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel Or _
                         MsgBoxStyle.DefaultButton3, My.Application.Info.Title)

                        Case MsgBoxResult.Cancel
                            e.Cancel = True
                            Exit Sub

                        Case MsgBoxResult.Yes
                            ' After saving, the ErrorProvider check below can still cancel the
                            ' close if Gravar left errors.
                            Gravar(0)

                        Case MsgBoxResult.No
                            ' Errors are cleared so that the check below does not keep the form
                            ' open. When the MDI parent is closing, the form is disposed at once.
                            frm_Principal.ErrorProvider.Clear()
                            If e.CloseReason = CloseReason.MdiFormClosing Then Me.Dispose()
                    End Select

                End If

                ' Runs whether or not the save prompt appeared, and its result decides whether the
                ' close is cancelled.
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Produto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Produto.GotFocus

        ' Passes the hint text "Código do Produto." to ComFocus when the box gains focus.
        ComFocus(txt_Produto, "Código do Produto.", 0)

    End Sub

    Private Sub txt_Produto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Produto.LostFocus

        SemFocus(txt_Produto, 1)

    End Sub

    Private Sub txt_Produto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Produto.KeyDown

        Try

            ' The search key opens the product search as if its button had been clicked.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Produto_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Produto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Produto.KeyPress

        ' Each typed character is replaced by the result of Letras.
        e.KeyChar = Letras(e.KeyChar)

    End Sub

    ' A close validates no box, as under .NET, where Mono's Form.Close validates every one (the
    ' disabled ones too, whose Validating would refill or refuse them): FormClosing's checks decide.
    Public Overrides Function ValidateChildren() As Boolean
        Return True
    End Function

End Class
