' Handles events for one part of the other-notes form: the redispatch carrier, the search code,
' seals, place and state of shipment, and buttons for copying, printing, sending the NF-e XML,
' costs and registering the arrival of goods. Most text boxes follow one pattern: GotFocus and
' LostFocus pass the box to ComFocus and SemFocus, KeyPress filters keys, and Validating looks the
' value up through an ADODB Recordset on the shared connection CnBanco. A successful lookup fills
' a description label; a failed one sets an error on the main form's ErrorProvider and cancels.
' The arrival routine runs its updates between Transacao_Iniciar and Transacao_Finalizar, then
' reloads the note through Codigo_Pesquisado and Localizar. Caught errors go to Trata_Erros
' together with the handler's name.
#Region " Imports "

Imports ADODB
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.QHelper
Imports Mivorio.Empresarial.QConversions
Imports Mivorio.Empresaria.DBO
Imports Mivorio.Empresaria.DBO.Models
Imports Mivorio.Empresaria.DBO.Models.Tbl_Notas_Emitidas
Imports nMivorio.Arquivos
Imports nMivorio.NFe.DanfeMontagem
Imports prj_PDV.Formularios.Formulario

#End Region


Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

#Region "Declaração de Variáveis"

#End Region

#Region "Criação do Título, Rodapé e Log"

#End Region

#Region "Efetivação dos Dados"

    Private Sub btn_Integracao_Contabil_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Integracao_Contabil.Click
    End Sub

#End Region

#Region "Transportador"

    Private Sub txt_Transportador_Redespacho_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Transportador_Redespacho.GotFocus
        ' ComFocus receives the box and the prompt text for this field, with flag 1; the search
        ' code, seal and shipment boxes pass 0.
        ComFocus(txt_Transportador_Redespacho, "Código do Transportador de Redespacho.", 1)
    End Sub

    Private Sub txt_Transportador_Redespacho_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Transportador_Redespacho.LostFocus
        SemFocus(txt_Transportador_Redespacho, 1)
    End Sub

    Private Sub txt_Transportador_Redespacho_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Transportador_Redespacho.KeyPress
        ' The typed character's code goes through Numeros, and the integer it returns replaces the
        ' key, so Numeros alone decides which keys this box accepts.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Transportador_Redespacho_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Transportador_Redespacho.KeyDown
        Try

            ' Cd_Campo_Pesq is compared with the pressed key, and a match opens the same search as
            ' the button. The KeyEventArgs is passed on as the EventArgs parameter, which works
            ' because it derives from that type.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Transportador_Redespacho_Click(sender, e)
            End If

        Catch Exc As Exception
            Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Transportador_Redespacho_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Transportador_Redespacho.Validating
        Try

            ' When the box holds exactly txt_DescCampo, validation is skipped, so the label and
            ' the error indicator keep their previous state.
            If txt_Transportador_Redespacho.Text = txt_DescCampo Then Exit Sub

            ' Non-numeric text, blank included, is not treated as an error. The label and the
            ' error are cleared instead, so the carrier can be left out.
            If IsNumeric(txt_Transportador_Redespacho.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Transportador Redespacho."
                ' DoEvents lets the status bar repaint before the blocking query runs.
                System.Windows.Forms.Application.DoEvents()

                Dim Rst_Solicitante As New Recordset
                Dim Sql As String = ""

                With Rst_Solicitante
                    ' A client-side cursor makes RecordCount return the real row count; a
                    ' server-side cursor may report -1, which would break the zero test below.
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' Only entities flagged X_Transportador = 1 match, so an existing entity that is
                ' not a carrier is rejected the same way as an unknown code.
                Sql = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Transportador_Redespacho.Text & " AND X_Transportador = 1"
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Solicitante, Sql)
                Sql = ""

                If Rst_Solicitante.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador_Redespacho, "Nenhum Transportador com este Código")
                    ' Cancelling the event keeps focus in the box until the user types a valid
                    ' carrier code or clears the field.
                    e.Cancel = True

                Else
                    ' The first row's DS_ENTIDADE becomes the carrier name shown beside the code.
                    lbl_Transportador_Redespacho.Text = Rst_Solicitante.Fields("DS_ENTIDADE").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador_Redespacho, "")

                End If

                Rst_Solicitante.Close()
                Rst_Solicitante = Nothing

            Else
                lbl_Transportador_Redespacho.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Transportador_Redespacho, "")

            End If

        Catch Exc As Exception
            Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Transportador_Redespacho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Transportador_Redespacho.Click
        Try

            ' The shared frm_Nome is assigned before Centra_Pesquisa opens frm_PesqEntidades. The
            ' suffix tells this carrier search apart from other searches started by the same form.
            frm_Nome = Me.Name & "_Transportador_Redespacho"

            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Transportador")

        Catch Exc As Exception
            Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Importar Dados"

    Private Sub btn_Importar_Dados_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Importar_Dados.Click
    End Sub

#End Region

#Region "Copiar Registro"

    Private Sub btn_Copiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Copiar.Click
        Copiar_Registro()
    End Sub

#End Region

#Region "Imprimir"

    Private Sub btn_ImprimirLancamentoAtual_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ImprimirLancamentoAtual.Click
        ' The conference report is printed for every value of ed_Status except 4.
        If ed_Status.Text <> 4 Then
            Relatorio_Conferencia()
        End If
    End Sub

#End Region

#Region "Exportar"

    Private Sub btn_Mivorio_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Mivorio.Click
    End Sub

#End Region

#Region "Código"

    Private Sub txt_Codigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Codigo.GotFocus
        ComFocus(txt_Codigo, "Código para Pesquisar.", 0)
    End Sub

    Private Sub txt_Codigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Codigo.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Codigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Codigo.LostFocus
        SemFocus(txt_Codigo, 1)
    End Sub

    Private Sub txt_Codigo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Codigo.Validating
        Try

            ' Same txt_DescCampo skip as the carrier box; non-numeric text only resets the status
            ' bar to "Pronto.".
            If txt_Codigo.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Codigo.Text) Then

                Dim Rst_Registro As New Recordset

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
                System.Windows.Forms.Application.DoEvents()

                Dim Sql As String = ""

                With Rst_Registro
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' The search is limited to the current Codigo_Empresa and Codigo_Filial, so a note
                ' number that belongs to another branch is reported as not found.
                Sql = "SELECT CD_NOTA FROM DBO.TBL_NOTAS_EMITIDAS WHERE (CD_NOTA = " & txt_Codigo.Text & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_FILIAL = " & Codigo_Filial & ")"
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Registro, Sql)
                Sql = ""

                ' Codigo_Pesquisado must be assigned before Localizar is called, the same order
                ' the arrival routine uses when it reloads.
                If Rst_Registro.RecordCount > 0 Then
                    Codigo_Pesquisado = Rst_Registro.Fields("CD_NOTA").Value
                    Call Localizar()
                Else
                    ' A missing number never creates a record. The box is cleared and Novo(0)
                    ' resets the form, so this box is used only for searching.
                    MsgBox("Nenhum Registro Localizado!" & vbNewLine & _
                           "O Código Digitado é Utilizado Apenas para Pesquisa.", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                    If txt_Codigo.Enabled = True Then txt_Codigo.Focus()

                    txt_Codigo.Text = ""
                    Call Novo(0)
                End If

                Rst_Registro.Close()
                Rst_Registro = Nothing

            End If

            ' Runs for numeric and non-numeric input alike.
            frm_Principal.st_Status.Text = "Pronto."

        Catch Exc As Exception
            Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "NFe"

    Private Sub btn_DisponibilizarArquivoXMLNFeViaFTP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_DisponibilizarArquivoXMLNFeViaFTP.Click
        ' Requires ed_Status 2 and an NF-e status whose first three characters are "100";
        ' Mid(text, 1, 3) takes that prefix, so "100 - text" yields "100". Otherwise the click
        ' does nothing.
        If ed_Status.Text = 2 And Mid(ed_Status_NFE.Text, 1, 3) = "100" Then
            frm_Chamou = Me.Name & "_Danfe"

            ' Any X_Armazena_XML value other than the exact string "True" sends the file through
            ' Arquivo_XML_FTP.
            If X_Armazena_XML <> "True" Then
                Arquivo_XML_FTP(True)
            Else
                ' The success message appears only when Armazena_XML_WCF returns True. It receives
                ' 1, the NF-e number, the entity, the note code and Nothing.
                If Armazena_XML_WCF(1, ed_NFE.Text, txt_Entidade.Text, lbl_Cod.Text, Nothing) Then
                    MsgBox("Arquivos Enviados com Sucesso!", vbInformation, My.Application.Info.Title)
                End If
            End If
        End If
    End Sub

#End Region

#Region "Custos"

    Private Sub btn_Custos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Custos.Click
        ' Costs open only while a note is loaded, that is, while lbl_Cod holds a number.
        If IsNumeric(lbl_Cod.Text) Then
            frm_Chamou = Me.Name
            Call Centra_Detalhamento(frm_Custos_Desdobramentos, 0)
        End If
    End Sub

#End Region

#Region "Alterações"

    Private Sub btn_Historico_Alteracoes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Historico_Alteracoes.Click
    End Sub

#End Region

#Region "Lacres"

    Private Sub txt_Lacres_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Lacres.GotFocus
        ComFocus(txt_Lacres, "Número dos Lacres.", 0)
    End Sub

    Private Sub txt_Lacres_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Lacres.LostFocus
        SemFocus(txt_Lacres, 1)
    End Sub

    Private Sub txt_Lacres_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Lacres.Validating
        Try

            ' Unlike the other boxes, the text is trimmed before it is compared with
            ' txt_DescCampo.
            If Trim(txt_Lacres.Text) = txt_DescCampo Then Exit Sub

            ' The seal numbers are added to the notes on a new line, or become the notes when
            ' these are blank. Seals already present in the notes are not added again.
            If InStr(txt_OBS.Text, txt_Lacres.Text) > 0 Then Exit Sub

            ' Blank seal text never reaches this point, because InStr with an empty search string
            ' returns 1. Example: notes "Fragile" and seals "123" become "Fragile", a new line,
            ' then "123".
            If Trim(txt_OBS.Text) = "" Then
                txt_OBS.Text = txt_Lacres.Text
            Else
                txt_OBS.Text = txt_OBS.Text & vbNewLine & txt_Lacres.Text
            End If

        Catch Exc As Exception
            Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Local do Embarque"

    Private Sub txt_Local_Embarque_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Local_Embarque.GotFocus
        ComFocus(txt_Local_Embarque, "Local do Embarque.", 0)
    End Sub

    Private Sub txt_Local_Embarque_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Local_Embarque.KeyPress
        ' Letras returns the character the box actually receives, so it controls which keys are
        ' accepted here and in the UF box.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Local_Embarque_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Local_Embarque.LostFocus
        SemFocus(txt_Local_Embarque, 1)
    End Sub

#End Region

#Region "UF do Embarque"

    Private Sub txt_UF_Embarque_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_UF_Embarque.GotFocus
        ComFocus(txt_UF_Embarque, "UF do Embarque.", 0)
    End Sub

    Private Sub txt_UF_Embarque_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_UF_Embarque.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_UF_Embarque_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_UF_Embarque.LostFocus
        SemFocus(txt_UF_Embarque, 1)
    End Sub

    Private Sub txt_UF_Embarque_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_UF_Embarque.Validating
        Try

            If txt_UF_Embarque.Text = txt_DescCampo Then Exit Sub

            ' A blank UF clears the state label and the error rather than failing, so the shipment
            ' state is optional.
            If Trim(txt_UF_Embarque.Text) <> "" Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando UF."
                System.Windows.Forms.Application.DoEvents()

                Dim Rst_Pesquisa As New Recordset
                Dim Sql As String = ""

                With Rst_Pesquisa
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                ' Single quotes are doubled so that a typed apostrophe stays inside the SQL string
                ' literal.
                Sql = "SELECT DS_ESTADO FROM DBO.TBL_ENDERECO_ESTADOS WHERE DS_UF = '" & Replace(txt_UF_Embarque.Text, "'", "''") & "'"
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Pesquisa, Sql)
                Sql = ""

                If Rst_Pesquisa.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_UF_Embarque, "Nenhum Registro com este Código.")
                    e.Cancel = True

                Else
                    ' The state name DS_ESTADO is shown next to the UF that was typed.
                    lbl_UF_Embarque.Text = Rst_Pesquisa.Fields("DS_ESTADO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_UF_Embarque, "")

                End If

                Rst_Pesquisa.Close()
                Rst_Pesquisa = Nothing

            Else
                lbl_UF_Embarque.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_UF_Embarque, "")

            End If

        Catch Exc As Exception
            Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "Informar Chegada de Mercadoria"

    Private Sub btn_Informar_Chegada_Mercadoria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informar_Chegada_Mercadoria.Click
        Try

            ' The guards run in order and exit without writing anything: a loaded note, a numeric
            ' document type, an NF-e status not starting with 101, 301 or 302, the Edit button
            ' enabled, ed_Status 2, and a document type whose operation is 1. Only then is the
            ' user asked to confirm.
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            If Not IsNumeric(txt_TipoDoc.Text) Then Exit Sub

            If Mid(ed_Status_NFE.Text, 1, 3) = "101" Then  'Cancelada
                MsgBox("Não é Possível Alterar uma NF-e Cancelada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If Mid(ed_Status_NFE.Text, 1, 3) = "301" Or Mid(ed_Status_NFE.Text, 1, 3) = "302" Then  'Denegadas
                MsgBox("Não é Possível Alterar uma NF-e Denegada.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' The exit is silent here, so edit permission follows the state of btn_Editar.
            If btn_Editar.Enabled = False Then Exit Sub

            If ed_Status.Text <> 2 Then
                MsgBox("Atenção... Status do Lançamento não Permite Realizar esse Operação.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Documento."
            System.Windows.Forms.Application.DoEvents()

            ' Busca_Campo_Tabela reads the CD_OPERACAO of the document type, and any value other
            ' than 1 stops the routine with a message.
            If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, "CD_OPERACAO", "TBL_TIPO_DOCUMENTOS", "CD_TIPODOCUMENTO = " & txt_TipoDoc.Text, "", "", False) <> 1 Then
                MsgBox("Este Procedimento só pode ser Realizado com Operações de Entrada!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            If MsgBox("Confirma Informar Chegada da Mercadoria?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
                Exit Sub
            End If

            ' Nothing has been written yet, so a failure to begin the transaction leaves the data
            ' untouched. Every later write shares this transaction until Transacao_Finalizar.
            If Transacao_Iniciar(Me) = False Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Dados de Estoque do Lançamento."
            System.Windows.Forms.Application.DoEvents()

            ' Clears the X_ESTOQUE_FUTURO flag on the note.
            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET X_ESTOQUE_FUTURO = 0 WHERE CD_NOTA = " & lbl_Cod.Text)

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Data de Entrada."
            System.Windows.Forms.Application.DoEvents()

            ' Style 112 of CONVERT gives an eight-character yyyymmdd text of the server's date,
            ' and HR_SAIDA takes the server's full current date and time, not the workstation
            ' clock.
            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_EMITIDAS SET DT_SAIDA = CONVERT(CHAR(8),GETDATE(),112), HR_SAIDA = GETDATE() WHERE (CD_NOTA = " & lbl_Cod.Text & ")")

            ' GravarMD5 runs after both updates to the note row and inside the same transaction.
            GravarMD5(String.Format("CD_NOTA = {0}", lbl_Cod.Text), "TBL_NOTAS_EMITIDAS", "")

            Dim Rst_Itens As New Recordset
            Dim Sql As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens NF - Custo Final."
            System.Windows.Forms.Application.DoEvents()

            With Rst_Itens
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' Only items whose operation is 1 are read from the SEL_NOTAS_EMITIDAS_ITENS view.
            Sql = "SELECT CD_ID, CD_NOTA, CD_ITEM, CD_MATERIAL, CD_CME, VL_UNITARIO, VL_UNITARIO_CONVERTIDO, DS_REGRA_CUSTO_FINAL FROM DBO.SEL_NOTAS_EMITIDAS_ITENS WHERE CD_OPERACAO = 1 AND CD_NOTA = " & lbl_Cod.Text
            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Itens, Sql)
            Sql = ""

            If Rst_Itens.RecordCount > 0 Then

                Do Until Rst_Itens.EOF = True
                    ' Items without a DS_REGRA_CUSTO_FINAL rule are skipped. The others pass the
                    ' rule, note, material, item id and converted unit price to
                    ' Atualiza_Custo_Final, with 2 as the last argument.
                    If IsDBNull(Rst_Itens.Fields("DS_REGRA_CUSTO_FINAL").Value) = False Then

                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Custo Final"
                        System.Windows.Forms.Application.DoEvents()
                        Atualiza_Custo_Final(Rst_Itens.Fields("DS_REGRA_CUSTO_FINAL").Value, lbl_Cod.Text, Rst_Itens.Fields("CD_MATERIAL").Value, Rst_Itens.Fields("CD_ID").Value, Rst_Itens.Fields("VL_UNITARIO_CONVERTIDO").Value, 2)

                    End If

                    Rst_Itens.MoveNext()
                Loop

            End If

            Rst_Itens.Close()
            Rst_Itens = Nothing

            'Recalcula momentos Futuros a partir do Lancamento de Entrada

            Dim Rst_Estoque As New Recordset

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Estoque."
            System.Windows.Forms.Application.DoEvents()

            With Rst_Estoque
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
            End With

            ' Reads every item of the note together with its company, branch, material, the
            ' DT_SAIDA just written and the operation of the note's document type.
            Sql = "SELECT  dbo.TBL_NOTAS_EMITIDAS.CD_NOTA, dbo.TBL_NOTAS_EMITIDAS_ITENS.CD_ID, dbo.TBL_NOTAS_EMITIDAS.DT_SAIDA, " & _
                          "dbo.TBL_NOTAS_EMITIDAS.CD_FILIAL, dbo.TBL_NOTAS_EMITIDAS.CD_EMPRESA, dbo.TBL_NOTAS_EMITIDAS_ITENS.CD_MATERIAL, " & _
                          "dbo.TBL_TIPO_DOCUMENTOS.CD_OPERACAO " & _
                   "FROM    dbo.TBL_NOTAS_EMITIDAS INNER JOIN " & _
                   "dbo.TBL_NOTAS_EMITIDAS_ITENS ON dbo.TBL_NOTAS_EMITIDAS.CD_NOTA = dbo.TBL_NOTAS_EMITIDAS_ITENS.CD_NOTA INNER JOIN " & _
                   "dbo.TBL_TIPO_DOCUMENTOS ON dbo.TBL_NOTAS_EMITIDAS.CD_TIPODOCUMENTO = dbo.TBL_TIPO_DOCUMENTOS.CD_TIPODOCUMENTO " & _
                   "WHERE(dbo.TBL_NOTAS_EMITIDAS.CD_NOTA = " & lbl_Cod.Text & ")"
            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst_Estoque, Sql)
            Sql = ""

            If Rst_Estoque.RecordCount > 0 Then

                Do Until Rst_Estoque.EOF = True

                    ' The operation comes from the note's document type, which was already
                    ' required to be 1, so every row of this note passes this test.
                    If Rst_Estoque.Fields("CD_OPERACAO").Value = 1 Then  'Entrada

                        ' PROCEDURE_CALCULA_ESTOQUE runs once per item with company, 2, note, item
                        ' id, DT_SAIDA formatted as yyMMdd, branch and material. It reads the
                        ' arrival date set above within the same transaction.
                        CnBanco.Execute("PROCEDURE_CALCULA_ESTOQUE " & Rst_Estoque.Fields("CD_EMPRESA").Value & ", 2," & Rst_Estoque.Fields("CD_NOTA").Value & ", " & Rst_Estoque.Fields("CD_ID").Value & ", '" & Format(Rst_Estoque.Fields("DT_SAIDA").Value, "yyMMdd") & "', " & Rst_Estoque.Fields("CD_FILIAL").Value & ", " & Rst_Estoque.Fields("CD_MATERIAL").Value)

                    End If

                    Rst_Estoque.MoveNext()
                Loop

            End If

            Rst_Estoque.Close()
            Rst_Estoque = Nothing

            ' If the commit fails, the routine exits without the success message or the reload.
            If Transacao_Finalizar(Me) = False Then Exit Sub

            MsgBox("INFORMAÇÕES DE CHEGADA DOS PRODUTOS ATUALIZADAS COM SUCESSO!", vbInformation, My.Application.Info.Title)

            ' Reloading through Codigo_Pesquisado and Localizar makes the screen show the updated
            ' dates and stock flag.
            Codigo_Pesquisado = lbl_Cod.Text
            Call Localizar()

            frm_Principal.st_Status.Text = "Pronto."

        Catch Exc As Exception

            ' The rollback sits in its own Try so that a failure while cancelling cannot hide the
            ' original error, which Trata_Erros still reports.
            Try
                Transacao_Cancelar(Me)

            Catch ExcTrans As Exception

            End Try

            Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region

End Class
