' Adds budget actions to the frm_Orcamentos form: generating service orders one unit at a time,
' finalizing and cancelling a budget, opening two print models, and the entry behavior of the
' situation, other-value and vehicle boxes. The write actions share one pattern: check that
' lbl_Cod holds a number, check the status or the user's permission, ask for confirmation, then
' run the SQL between Transacao_Iniciar and Transacao_Finalizar. GravarMD5 is called after each
' write. Any exception leads to Transacao_Cancelar and then Trata_Erros. The text boxes share one
' event order: GotFocus calls ComFocus, KeyPress filters keys, KeyDown on Cd_Campo_Pesq opens the
' lookup, Validating resolves the code, and LostFocus calls SemFocus.
Imports System.ComponentModel
Imports Mivorio.Empresarial.Negocios
Imports System.Reflection


Imports prj_PDV.PririroComum
Imports Mivorio.TEF
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Math

Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

#Region "Gerar Ordem de Serviço por Item"
    ''' <summary>
    ''' Creates a separate service order for every unit of every service in the budget, so a service
    ''' with quantity 3 yields three orders, each holding a single service row. The whole run is one
    ''' transaction, so a failing insert makes the catch block roll back every order of the run. The
    ''' message shown at the end lists each order number created.
    ''' </summary>
    Private Sub Gerar_Ordem_Servico_Individual_Servico()

        ' Declared outside the Try so the catch block can close it when the failure happens while
        ' it is still open.
        Dim Rst_Delivery_Iten_Servicos As New ADODB.Recordset

        Try

            ' Without a numeric budget code the routine stops, since the later SQL concatenates
            ' lbl_Cod.Text directly.
            If Not IsNumeric(lbl_Cod.Text) Then

                Exit Sub

            End If

            Dim Rst_Delivery As New ADODB.Recordset

            Dim Sql_Delivery As String = ""
            Dim sMsgErro As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
            System.Windows.Forms.Application.DoEvents()

            With Rst_Delivery

                .ActiveConnection = ConexaoBd.CnBanco
                ' Value 3 is the ADO client-side cursor, which makes RecordCount hold the real row
                ' count tested just below.
                .CursorLocation = 3

                ' Any order already linked to this budget blocks generation. CLng throws if
                ' txt_Codigo is not numeric, which lands in the catch block.
                Sql_Delivery = "SELECT CD_ORDEM FROM DBO.TBL_ORDEM_SERVICO WHERE CD_ORCAMENTO = " & CLng(Me.txt_Codigo.Text)

                Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Delivery, Sql_Delivery)
                Sql_Delivery = String.Empty

                If .RecordCount > 0 Then

                    sMsgErro = "IMPOSSÍVEL GERAR ORDEM DE SERVIÇO!" & ControlChars.CrLf & ControlChars.CrLf

                    ' Collects every existing order number into the message, one per line, so the
                    ' user sees all of them and not just the first.
                    Do While Not .EOF

                        sMsgErro += "Ordem de Serviço já Gerada no Lançamento Número: " & .Fields("CD_ORDEM").Value & ControlChars.CrLf

                        .MoveNext()

                    Loop

                End If

                .Close()

            End With

            Rst_Delivery = Nothing

            ' At this point a non-blank message can only be the block message built above.
            If Trim(sMsgErro) <> "" Then

                MsgBox(sMsgErro, MsgBoxStyle.Exclamation, My.Application.Info.Title)

                Exit Sub

            Else

                ' Cleared so the same variable can later carry the success message.
                sMsgErro = ""

            End If

            ' DefaultButton2 makes No the default, so pressing Enter does not generate orders.
            If MsgBox("Confirma Geração da Ordem de Serviço?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = vbNo Then

                Exit Sub

            End If

            Loading_Inicia()

            If Not Transacao_Iniciar(Me) Then

                Exit Sub

            End If

            Dim Sql_Status_Padrao_Os As String = ""

            Dim CD_ENTIDADE As String

            Dim dSets As System.Data.DataSet = New DataSet

            ' Reads the default order status from the budget settings. With no table, no row or a
            ' non-numeric value, the status falls back to 1 below.
            dSets = Get_Configuracoes_Orcamentos()

            If dSets.Tables.Count > 0 Then

                If dSets.Tables(0).Rows.Count() > 0 Then

                    Sql_Status_Padrao_Os = dSets.Tables(0).Rows(0)("CD_STATUS_PADRAO").ToString()

                End If

            End If

            ' Código do Status Padrão.

            If Not IsNumeric(Sql_Status_Padrao_Os) Then

                Sql_Status_Padrao_Os = "1"

            End If

            Dim Rst_Delivery_Sistema As New ADODB.Recordset

            '========================================================================================================================================================
            ' Identity!

            Dim CD_ORDEM_OS As Long = 0
            ' Every service row is written with item number 1, since each order built here holds
            ' exactly one service.
            Dim Item As Long = 1

            '========================================================================================================================================================
            ' Aquisição de Entidade da Filial.

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Código da Entidade da Filial."
            System.Windows.Forms.Application.DoEvents()

            ' The branch's entity code is read once and later written into CD_TECNICO of every
            ' service row. It is concatenated into the SQL, so it must hold text the INSERT can
            ' parse.
            CD_ENTIDADE = Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "CD_ENTIDADE", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)

            '========================================================================================================================================================
            ' Aquisição dos Itens do Delivery.

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Serviços Orçamento."
            System.Windows.Forms.Application.DoEvents()

            With Rst_Delivery_Iten_Servicos

                .ActiveConnection = ConexaoBd.CnBanco
                .CursorLocation = 3

                Sql_Delivery = "SELECT CD_ITEM, CD_SERVICO, DS_SERVICO, DS_UNIDADE, DS_OBS, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL FROM DBO.SEL_ORCAMENTOS_SERVICOS WHERE CD_ORCAMENTO = " & lbl_Cod.Text

                ' Opened directly rather than through Abrir_RecordSet. The client cursor set above
                ' still gives a usable RecordCount.
                .Open(Sql_Delivery, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Sql_Delivery = String.Empty

                If .RecordCount > 0 Then

                    ' Laço.

                    Do While Not .EOF

                        ' Runs once per unit: quantity 3 gives i = 0, 1, 2 and three orders, while
                        ' quantity 0 gives 0 To -1 and no order. CInt rounds after 1 is
                        ' subtracted, so a fractional 2.5 becomes CInt(1.5) = 2 and still yields
                        ' three orders.
                        For i As Integer = 0 To CInt(.Fields("NR_QUANTIDADE").Value - 1)

                            ' Validar Estrutura por Linha.
                            frm_Principal.st_Status.Text = "Aguarde Gerando Cabecalho OS."
                            System.Windows.Forms.Application.DoEvents()

                            ' Copies the order header from the budget view SEL_ORCAMENTOS. The
                            ' budget's entity becomes CD_CLIENTE, its name becomes DS_CLIENTE, and
                            ' a missing quote rate becomes 1. Both user columns get the current
                            ' user, the status comes from the setting read above, and the origin
                            ' is the fixed value 18. Every order of the run therefore gets the
                            ' same header and the budget's full VL_TOTAL.
                            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO(" _
                            & "CD_EMPRESA, " _
                            & "CD_FILIAL, " _
                            & "    CD_USUARIO, " _
                            & "             CD_USUARIOAT, " _
                            & "          CD_STATUS, " _
                            & "            CD_ORIGEM_DADOS, " _
                            & "CD_STATUS_SITUACAO, " _
                            & "DT_CADASTRO, " _
                            & "DT_ATUALIZACAO, " _
                            & "CD_CLIENTE, " _
                            & " CD_CARTEIRA, " _
                            & "CD_FORMA_PAGAMENTO, " _
                            & "DT_EMISSAO, " _
                            & "DS_CLIENTE, " _
                            & " DS_OBS, " _
                            & "             NR_TELEFONE, " _
                            & "     VL_TOTAL, " _
                            & "CD_ORCAMENTO, " _
                            & "VL_COTACAO)" _
                            & "SELECT" _
                            & "							   CD_EMPRESA, " _
                            & "CD_FILIAL, " _
                            & Codigo_Usuario & " , " _
                            & Codigo_Usuario & ", " _
                            & Sql_Status_Padrao_Os & ", " _
                            & "18, " _
                            & "             CD_STATUS_SITUACAO, " _
                            & "GETDATE(),  " _
                            & " GETDATE(),   " _
                            & "   CD_ENTIDADE, " _
                            & "CD_CARTEIRA, " _
                            & "CD_FORMA_PAGAMENTO, " _
                            & "DT_EMISSAO, " _
                            & "DS_ENTIDADE, " _
                            & "DS_OBS, " _
                            & "1 AS NR_TELEFONE, " _
                            & "VL_TOTAL, " _
                            & "CD_ORCAMENTO, " _
                            & "ISNULL(VL_COTACAO, 1) FROM DBO.SEL_ORCAMENTOS WHERE CD_ORCAMENTO = " & lbl_Cod.Text)

                            ' Must run right after the header INSERT and before the service
                            ' INSERT, because the new CD_ORDEM is the key that ties the service
                            ' row to its header.
                            CD_ORDEM_OS = Busca_Identity("TBL_ORDEM_SERVICO")
                            Call GravarMD5(String.Format("CD_ORDEM = {0}", CD_ORDEM_OS), "TBL_ORDEM_SERVICO", "")

                            ' The success heading is added only on the first order. Later
                            ' iterations just append their numbers, so orders 10 and 11 give the
                            ' heading followed by two lines.
                            If Trim(sMsgErro) = "" Then

                                sMsgErro = "Ordem de Serviço Gerada com Sucesso!" & ControlChars.CrLf & ControlChars.CrLf

                            End If

                            sMsgErro += "Ordem de Serviço Número: " & CD_ORDEM_OS & ControlChars.CrLf

                            '=========================================================================================================================================
                            ' Gravação dos Itens.

                            ' Validar Estrutura por Linha.
                            frm_Principal.st_Status.Text = "Aguarde... Gravando Itens da OS"
                            System.Windows.Forms.Application.DoEvents()

                            ' Writes the single service row for this unit. Quantity is always 1,
                            ' and both VL_UNITARIO and VL_TOTAL receive the unit price, so 3 units
                            ' at 50 yield three orders with one row of 50 each. Single quotes in
                            ' text fields are doubled to keep the SQL literals valid, and a null
                            ' DS_OBS is written as NULL. Replace turns a culture's decimal comma
                            ' into a dot, so 12,5 is written as 12.5.
                            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TBL_ORDEM_SERVICO_SERVICOS(" _
                              & "    CD_ORDEM, " _
                              & "            CD_USUARIO, " _
                              & "           CD_USUARIOAT, " _
                              & "           CD_ITEM, " _
                              & "           CD_SERVICO, " _
                              & "                           DS_SERVICO, " _
                              & "                          DS_OBS, " _
                              & "                                                                                  DT_CADASTRO, " _
                              & "DT_ATUALIZACAO, " _
                              & "NR_QUANTIDADE, " _
                              & "VL_UNITARIO, " _
                              & "                                                   VL_TOTAL, " _
                              & "                                                      CD_TECNICO)" _
                              & "VALUES " _
                              & "						           (" & CD_ORDEM_OS & ",  " & Codigo_Usuario & ", " & Codigo_Usuario & ", " & Item & ", " & .Fields("CD_SERVICO").Value & ", '" & Replace(.Fields("DS_SERVICO").Value & "", "'", "''") & "', " _
                              & IIf(IsDBNull(.Fields("DS_OBS").Value), "NULL", "'" & Replace(.Fields("DS_OBS").Value & "", "'", "''") & "'") & ", " _
                              & "GETDATE(),  " _
                              & " GETDATE(),   " _
                              & "   1,        " _
                              & " " & Replace(CDbl(.Fields("VL_UNITARIO").Value), ",", ".") & ", " _
                              & Replace(CDbl(.Fields("VL_UNITARIO").Value), ",", ".") & ", " _
                              & CD_ENTIDADE & ")")

                            Call GravarMD5(String.Format("CD_ORDEM = {0}", CD_ORDEM_OS), "TBL_ORDEM_SERVICO_SERVICOS", "")

                        Next

                        ' Moves to the next service only after every unit of the current one has
                        ' been handled.
                        .MoveNext()

                    Loop

                End If

                .Close()

            End With

            ' Validar Estrutura por Linha.
            frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

            ' Commits all orders at once, and the user sees no confirmation unless the commit
            ' succeeds.
            If Not Transacao_Finalizar(Me) Then

                Exit Sub

            End If

            Loading_Fim()

            ' The message stays blank, and nothing is shown, when the budget had no services.
            If Trim(sMsgErro) <> "" Then

                MsgBox(sMsgErro, MsgBoxStyle.Information, My.Application.Info.Title)

            End If

            CD_ORDEM_OS = 0

        Catch ex As Exception

            Try

                ' Wrapped in its own Try so a failing rollback, for instance when the error came
                ' before any transaction started, does not hide the original error reported below.
                Call Transacao_Cancelar(Me)

            Catch ex_2 As Exception

            End Try

            ' The services recordset can still be open when the failure happened inside the loop.
            If Rst_Delivery_Iten_Servicos.State = ADODB.ObjectStateEnum.adStateOpen Then

                Rst_Delivery_Iten_Servicos.Close()

            End If

            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

#End Region

    Private Sub btn_ImprimirOrcamento_Modelo2_Click(sender As Object, e As EventArgs) Handles btn_ImprimirOrcamento_Modelo2.Click

        ' Relatorio receives 1 for model 2, while the model 3 button passes 2.
        Call Relatorio(1)

    End Sub

    Private Sub txt_Status_Situacao_GotFocus(sender As Object, e As EventArgs) Handles txt_Status_Situacao.GotFocus

        Call ComFocus(txt_Status_Situacao, "Código da Carteira.", 1)

    End Sub

    Private Sub txt_Status_Situacao_LostFocus(sender As Object, e As EventArgs) Handles txt_Status_Situacao.LostFocus

        Call SemFocus(txt_Status_Situacao, 1)

    End Sub

    Private Sub txt_Status_Situacao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Status_Situacao.KeyPress

        ' Replaces the typed character with the code Numeros returns for it, so all filtering is
        ' decided inside Numeros.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Status_Situacao_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Status_Situacao.KeyDown

        Try

            ' The key stored in Cd_Campo_Pesq opens the same lookup as the search button.
            If e.KeyCode = Cd_Campo_Pesq Then

                btn_Status_Situacao_Click(sender, e)

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Status_Situacao_Validating(sender As Object, e As CancelEventArgs) Handles txt_Status_Situacao.Validating

        Try

            ' The lookup is skipped while the box still holds the text in txt_DescCampo.
            If txt_Status_Situacao.Text = txt_DescCampo Then

                Exit Sub

            End If

            ' A numeric code is resolved to its description. Anything else clears the label and
            ' the error mark without cancelling, so a blank box is accepted.
            If IsNumeric(txt_Status_Situacao.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Situação."
                System.Windows.Forms.Application.DoEvents()

                Dim Rst_Delivery_Status_Situacoes As New ADODB.Recordset
                Dim Sql_Delivery_Status_Situacoes As String

                With Rst_Delivery_Status_Situacoes

                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = 3

                    Sql_Delivery_Status_Situacoes = "SELECT DS_STATUS FROM DBO.TBL_STATUS_ORDEM_SERVICO WHERE CD_STATUS = " & txt_Status_Situacao.Text

                    Abrir_RecordSet(MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Delivery_Status_Situacoes, Sql_Delivery_Status_Situacoes)
                    Sql_Delivery_Status_Situacoes = String.Empty

                    ' An unknown code shows the error and cancels validation, which keeps focus in
                    ' the box until it holds a valid code or non-numeric text.
                    If .RecordCount = 0 Then

                        Provider_Erro(frm_Principal.ErrorProvider, txt_Status_Situacao, "Nenhum Registro com este Código.")

                        e.Cancel = True
                    Else

                        lbl_Status_Situacao.Text = .Fields("DS_STATUS").Value

                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Status_Situacao, "")

                    End If

                    .Close()

                End With

                Rst_Delivery_Status_Situacoes = Nothing

            Else

                lbl_Status_Situacao.Text = ""

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Status_Situacao, "")

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Status_Situacao_Click(sender As Object, e As EventArgs) Handles btn_Status_Situacao.Click

        Try

            ' frm_Nome is assigned this form's name plus a suffix before Centra_Pesquisa is called
            ' with frm_PesqPadrao.
            frm_Nome = Me.Name & "_Status_Situacao_Orcamento"

            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Status_Situacao")

        Catch ex As Exception

            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_ImprimirOrcamento_Modelo3_Click(sender As Object, e As EventArgs) Handles btn_ImprimirOrcamento_Modelo3.Click

        Call Relatorio(2)

    End Sub

    Private Sub btn_Gerar_Ordem_Servico_Menu_Click(sender As Object, e As EventArgs) Handles btn_Gerar_Ordem_Servico_Menu.Click

        ' The menu button runs Gerar_Ordem_Servico, while the button below runs the per-unit
        ' variant defined in this file.
        Call Gerar_Ordem_Servico()

    End Sub

    Private Sub btn_Gerar_Ordem_Servico_Individual_Servico_Click(sender As Object, e As EventArgs) Handles btn_Gerar_Ordem_Servico_Individual_Servico.Click

        Call Gerar_Ordem_Servico_Individual_Servico()

    End Sub

    Private Sub btn_Importar_Dados_Click(sender As Object, e As EventArgs) Handles btn_Importar_Dados.Click

    End Sub

    Private Sub txt_VlOutras_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlOutras.KeyPress

        ' Handled takes the result of Verifica_Itens, so a True result discards the key. The
        ' character is still mapped through NumerosD, which also receives the active control's
        ' current text.
        e.Handled = Verifica_Itens()
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))

    End Sub

    Private Sub txt_VlOutras_LostFocus(sender As Object, e As EventArgs) Handles txt_VlOutras.LostFocus

        Call SemFocus(txt_VlOutras, 1)

    End Sub

    Private Sub txt_VlOutras_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlOutras.Validating


        Try

            If txt_VlOutras.Text = txt_DescCampo Then

                Exit Sub

            End If

            ' Any text other than txt_DescCampo makes the form run Formata_Campos.
            Call Formata_Campos()

        Catch ex As Exception

            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Marks the budget finalized by setting CD_STATUS to 2. It first checks that the status is not
    ''' already 2 and that the user's X_PERMITIR_FINALIZAR_ORCAMENTO flag is true.
    ''' </summary>
    Private Sub btn_Finalizar_Click(sender As Object, e As EventArgs) Handles btn_Finalizar.Click

        Try

            If Not IsNumeric(lbl_Cod.Text) Then

                Exit Sub

            End If

            ' CDbl throws if ed_Status is blank or non-numeric, and the catch block then reports
            ' the error.
            If CDbl(ed_Status.Text) = 2 Then

                MsgBox("ORÇAMENTO ATUAL JÁ ENCONTRA-SE FINALIZADO!", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                Exit Sub

            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Pemissão de Finalizar Orçamento."
            System.Windows.Forms.Application.DoEvents()

            ' The column text goes through CBool, so a value that cannot be converted raises an
            ' exception and ends in the catch block.
            If Not CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_PERMITIR_FINALIZAR_ORCAMENTO", "TBL_USUARIOS", "CD_CODUSUARIO = " & Codigo_Usuario, "", "", False)) Then

                MsgBox("Usuário sem Permissão de Finalizar Orçamentos!" & vbCrLf & "Verifique as Configurações do Usuário." & vbCrLf & "[Menu / Gerenciador Empresa / Cadastro de Usuários].", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                Exit Sub

            End If

            If MsgBox("Confirma Finalizar Orçamento Atual?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbNo Then

                Exit Sub

            End If

            If Not Transacao_Iniciar(Me) Then

                Exit Sub

            End If

            frm_Principal.st_Status.Text = "Aguarde... Finalizando Orçamento."
            System.Windows.Forms.Application.DoEvents()

            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 2 WHERE CD_ORCAMENTO = " & lbl_Cod.Text)
            Call GravarMD5(String.Format("CD_ORCAMENTO = {0}", Me.lbl_Cod.Text), "TBL_ORCAMENTOS", "")

            If Not Transacao_Finalizar(Me) Then

                Exit Sub

            End If

            ' Runs only after a successful commit: Codigo_Pesquisado is set to this budget before
            ' Localizar is called.
            Codigo_Pesquisado = CLng(lbl_Cod.Text)
            Call Localizar()

        Catch ex As Exception

            Try

                Call Transacao_Cancelar(Me)

            Catch ex_2 As Exception


            End Try

            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Cancels the budget by setting CD_STATUS to 4 and appending a required reason to DS_OBS,
    ''' after the status and permission checks.
    ''' </summary>
    Private Sub btn_CancelaNF_Click(sender As Object, e As EventArgs) Handles btn_CancelaNF.Click

        Try

            If Not IsNumeric(lbl_Cod.Text) Then

                Exit Sub

            End If

            ' 4 is the value this routine writes, so a budget already at 4 cannot be cancelled
            ' again.
            If CDbl(ed_Status.Text) = 4 Then

                MsgBox("O STATUS DO LANÇAMENTO NÃO PERMITE O CANCELAMENTO.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                Exit Sub

            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Pemissão de Cancelar Orçamento."
            System.Windows.Forms.Application.DoEvents()

            If Not CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_PERMITIR_CANCELAR_ORCAMENTO", "TBL_USUARIOS", "CD_CODUSUARIO = " & Codigo_Usuario, "", "", False)) Then

                MsgBox("Usuário sem Permissão de Cancelar Orçamentos!" & vbCrLf & "Verifique as Configurações do Usuário." & vbCrLf & "[Menu / Gerenciador Empresa / Cadastro de Usuários].", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                Exit Sub

            End If

            If MsgBox("Confirma Cancelar Orçamento Atual?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = vbNo Then

                Exit Sub

            End If

            Dim Ds_Motivo As String = ""

            ' InputBox returns an empty string when the user presses Cancel, so cancelling the
            ' prompt is handled like a blank reason.
            Ds_Motivo = InputBox("Digite o Motivo do Cancelamento: ", "Motivo")

            If Trim(Ds_Motivo) = "" Then

                MsgBox("O Motivo deve ser Informado! Operação não Realizada.", MsgBoxStyle.Critical, My.Application.Info.Title)

                Exit Sub

            End If

#Region "Buscar Observação Atual"

            Dim Sql_Msg_Obs As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "DS_OBS", "TBL_ORCAMENTOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)

            If Trim(Sql_Msg_Obs) <> "" Then

                Sql_Msg_Obs += " "

            End If

            ' An observation of 'Entregar sexta' with the reason 'Cliente desistiu' becomes
            ' 'Entregar sexta Motivo Cancelamento: Cliente desistiu'. Trim removes the space added
            ' above, and the literal's own leading space separates the two parts. An empty
            ' observation leaves that leading space at the start of the result.
            Sql_Msg_Obs = Trim(Sql_Msg_Obs) & " Motivo Cancelamento: " & Ds_Motivo

#End Region

            If Not Transacao_Iniciar(Me) Then

                Exit Sub

            End If

            ' In the UPDATE that follows, single quotes in the observation are doubled so the
            ' reason can contain apostrophes without breaking the literal.
            frm_Principal.st_Status.Text = "Aguarde... Cancelando Orçamento."
            System.Windows.Forms.Application.DoEvents()

            ' Rotina de Cancelamento.

            ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 4, DS_OBS = '" & Replace(Sql_Msg_Obs, "'", "''") & "' WHERE CD_ORCAMENTO = " & lbl_Cod.Text)
            Call GravarMD5(String.Format("CD_ORCAMENTO = {0}", Me.lbl_Cod.Text), "TBL_ORCAMENTOS", "")

            If Not Transacao_Finalizar(Me) Then

                Exit Sub

            End If

            Codigo_Pesquisado = CLng(lbl_Cod.Text)
            Call Localizar()

        Catch ex As Exception

            Try

                Call Transacao_Cancelar(Me)

            Catch ex_2 As Exception


            End Try

            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Veiculo_GotFocus(sender As Object, e As EventArgs) Handles txt_Veiculo.GotFocus

        ' Passes 0 as the last argument to ComFocus, where the situation box passes 1. LostFocus
        ' still passes 1 to SemFocus.
        Call ComFocus(txt_Veiculo, "Código do Veículo.", 0)

    End Sub

    Private Sub txt_Veiculo_LostFocus(sender As Object, e As EventArgs) Handles txt_Veiculo.LostFocus

        Call SemFocus(txt_Veiculo, 1)

    End Sub

    Private Sub txt_Veiculo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Veiculo.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Veiculo_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Veiculo.KeyDown

        Try

            If e.KeyCode = Cd_Campo_Pesq Then

                ' The same Cd_Campo_Pesq key that triggers the situation lookup opens the vehicle
                ' search here.
                btn_Veiculo_Click(sender, e)

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

End Class
