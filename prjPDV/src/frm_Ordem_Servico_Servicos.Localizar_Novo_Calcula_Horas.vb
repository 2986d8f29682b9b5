' Loads one service item of a service order into this form, resets the form for a new item, copies
' the order's header data from the calling order form, and refreshes the item count and total for
' the order. Localizar queries the item by order number and the pending item code, fills the
' controls, then pulls the header, puts back the item's own currency unit value and recomputes
' totals. The forms share TbOrdem_ServicoItens, which Localizar leaves open on the found row;
' Calcula_Horas reads it to tell whether the times were edited. X_Calculou_Horas limits
' Calcula_Horas to one calculation while it stays set.
Imports ADODB
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports prj_PDV.Procedures
Imports prj_PDV.Mensagens
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Design.ViewModels.Mivorio
Imports System.Data.SqlClient.SqlDbType

Imports Microsoft

Imports Microsoft.VisualBasic.FileIO

Imports Mivorio.Empresarial.BD.Mivorio.SmartScan.View_Follow

Imports System.Drawing.Imaging

Imports System.Web
Imports System.Runtime.CompilerServices

Partial Public Class frm_Ordem_Servico_Servicos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the item named by Codigo_Pesquisado within the order in ed_Pedido and shows it,
    ''' together with the descriptions of its related records, which the view returns in the same
    ''' row.
    ''' </summary>
    Private Sub Localizar()

        Dim Rst As Recordset
        Dim Db_SELECT As String = Nothing

        Try

            ' An unset code means no item is pending, so nothing is queried and the form is left
            ' as it is.
            If Codigo_Pesquisado = Nothing Then
                Exit Sub
            End If

            Type_Cast(Me)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
            Application.DoEvents()
            Loading_Inicia()

            Rst = TbOrdem_ServicoItens

            ' State 1 is an open recordset, and ADODB will not open a recordset that is already
            ' open, so it is closed first.
            If Rst.State = 1 Then Rst.Close()
            ' CLng throws if ed_Pedido is empty or not numeric, which sends control to the Catch.
            ' For order 150 and item 3 the filter reads WHERE (CD_ORDEM = 150) AND (CD_ITEM = 3).
            Db_SELECT = "SELECT * FROM DBO.SEL_ORDEM_SERVICO_SERVICOS " &
                        "WHERE (CD_ORDEM = " & CLng(Me.ed_Pedido.Text) & ") AND " &
                        "(CD_ITEM = " & Codigo_Pesquisado & ")"
            ' No connection argument is passed, so the recordset's existing connection is used.
            ' The pessimistic lock keeps the row held while it is open.
            Rst.Open(Db_SELECT, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
            ' The code is cleared as soon as it has been used, so a later call with no new code
            ' exits at the top.
            Codigo_Pesquisado = Nothing

            Db_SELECT = String.Empty
            ' A count of zero or less ends the lookup with the buttons in mode 4 and no fields
            ' filled.
            If Rst.RecordCount <= 0 Then
                Controla_Botoes(4)
                Loading_Fim()
                Exit Sub
            End If

            'Tabela Principal
            If IsNumeric(Rst.Fields("CD_ID").Value) Then Me.lbl_ID.Text = Rst.Fields("CD_ID").Value                  'Campo Numérico
            ' Each control is written only when its column passes the numeric, date or not-null
            ' test. A null column leaves the control with whatever it held before.
            If IsNumeric(Rst.Fields("CD_ITEM").Value) Then Me.ed_Item.Text = Rst.Fields("CD_ITEM").Value         'Campo Numérico
            If IsNumeric(Rst.Fields("CD_SERVICO").Value) Then Me.txt_Servico.Text = Rst.Fields("CD_SERVICO").Value         'Campo Numérico
            If IsNumeric(Rst.Fields("CD_TECNICO").Value) Then Me.txt_Tecnico.Text = Rst.Fields("CD_TECNICO").Value         'Campo Numérico
            If IsNumeric(Rst.Fields("CD_TABELA_PRECO").Value) Then Me.lbl_Tabela_Preco.Text = Rst.Fields("CD_TABELA_PRECO").Value                   'Campo Texto
            If IsNumeric(Rst.Fields("VL_DESCONTO").Value) Then Me.txt_VlDesconto.Text = Rst.Fields("VL_DESCONTO").Value                   'Campo Texto
            If IsNumeric(Rst.Fields("PR_DESCONTO").Value) Then Me.txt_PrDesconto.Text = Rst.Fields("PR_DESCONTO").Value                   'Campo Texto
            If IsNumeric(Rst.Fields("NR_QUANTIDADE").Value) Then Me.txt_NrQuantidade.Text = Rst.Fields("NR_QUANTIDADE").Value                   'Campo Texto
            If IsNumeric(Rst.Fields("VL_UNITARIO").Value) Then Me.txt_VlUnitario.Text = Rst.Fields("VL_UNITARIO").Value                   'Campo Texto
            If IsNumeric(Rst.Fields("VL_TOTAL").Value) Then Me.ed_VlTotal.Text = Rst.Fields("VL_TOTAL").Value                   'Campo Texto
            If IsNumeric(Rst.Fields("PR_COMISSAO").Value) Then Me.txt_PrComissao.Text = Rst.Fields("PR_COMISSAO").Value                   'Campo Texto
            If IsNumeric(Rst.Fields("NR_HORIMETRO_INICIAL").Value) Then Me.txt_Horimetro_Inicial.Text = Rst.Fields("NR_HORIMETRO_INICIAL").Value                   'Campo Texto
            If IsNumeric(Rst.Fields("NR_HORIMETRO_FINAL").Value) Then Me.txt_Horimetro_Final.Text = Rst.Fields("NR_HORIMETRO_FINAL").Value                   'Campo Texto
            If IsNumeric(Rst.Fields("CD_DEPARTAMENTO").Value) Then Me.txt_Departamento.Text = Rst.Fields("CD_DEPARTAMENTO").Value                   'Campo Texto
            If IsNumeric(Rst.Fields("CD_SUBDEPARTAMENTO").Value) Then Me.txt_SubDepartamento.Text = Rst.Fields("CD_SUBDEPARTAMENTO").Value                   'Campo Texto
            If Not IsDBNull(Rst.Fields("DS_OBS").Value) Then Me.txt_OBS.Text = Rst.Fields("DS_OBS").Value                   'Campo Texto
            ' Times are formatted as 24-hour HH:mm:ss, for example 14:05:00. Calcula_Horas
            ' compares against this same format, so changing it here would make unchanged times
            ' look edited.
            If IsDate(Rst.Fields("HR_FIM").Value) Then Me.txt_HrFim.Text = Format(CDate(Rst.Fields("HR_FIM").Value), "HH:mm:ss")                'Campo Data/Hora
            If IsDate(Rst.Fields("HR_INICIO").Value) Then Me.txt_Hora_Inicio.Text = Format(CDate(Rst.Fields("HR_INICIO").Value), "HH:mm:ss")          'Campo Data/Hora
            If IsDate(Rst.Fields("HR_FIM_MANHA").Value) Then Me.txt_Hora_Fim_Manha.Text = Format(CDate(Rst.Fields("HR_FIM_MANHA").Value), "HH:mm:ss")          'Campo Data/Hora
            If IsDate(Rst.Fields("HR_INICIO_MANHA").Value) Then Me.txt_Hora_Inicio_Manha.Text = Format(CDate(Rst.Fields("HR_INICIO_MANHA").Value), "HH:mm:ss")          'Campo Data/Hora
            If IsDate(Rst.Fields("HR_FIM_TARDE").Value) Then Me.txt_Hora_Fim_Tarde.Text = Format(CDate(Rst.Fields("HR_FIM_TARDE").Value), "HH:mm:ss")          'Campo Data/Hora
            If IsDate(Rst.Fields("HR_INICIO_TARDE").Value) Then Me.txt_Hora_Inicio_Tarde.Text = Format(CDate(Rst.Fields("HR_INICIO_TARDE").Value), "HH:mm:ss")          'Campo Data/Hora
            ' Unlike the time columns, these dates are assigned without a format, so the text
            ' follows the default date-to-string conversion.
            If IsDate(Rst.Fields("DT_CADASTRO").Value) Then Me.lbl_DtCadastro.Text = Rst.Fields("DT_CADASTRO").Value           'Campo Data/Hora
            If IsDate(Rst.Fields("DT_ATUALIZACAO").Value) Then Me.lbl_DtAtualizacao.Text = Rst.Fields("DT_ATUALIZACAO").Value           'Campo Data/Hora
            If IsDate(Rst.Fields("DT_SERVICO").Value) Then Me.txt_Dt_Servico.Text = Rst.Fields("DT_SERVICO").Value           'Campo Data/Hora
            If IsNumeric(Rst.Fields("VL_UNITARIO_MOEDA").Value) Then Me.txt_Vl_Unitario_Moeda.Text = Rst.Fields("VL_UNITARIO_MOEDA").Value
            If IsNumeric(Rst.Fields("VL_TOTAL_MOEDA").Value) Then Me.ed_Vl_Total_Item_Moeda.Text = Rst.Fields("VL_TOTAL_MOEDA").Value

            ' The reason for a changed unit price and its label are shown only when the column
            ' holds a value, and hidden and emptied otherwise.
            If Not IsDBNull(Rst.Fields("DS_MOTIVO_VL_UNITARIO").Value) Then
                Me.txt_Motivo_VlUnitario.Text = Rst.Fields("DS_MOTIVO_VL_UNITARIO").Value
                Me.txt_Motivo_VlUnitario.Visible = True
                Me.lab_Motivo_VlUnitario.Visible = True
            Else
                Me.txt_Motivo_VlUnitario.Text = ""
                Me.txt_Motivo_VlUnitario.Visible = False
                Me.lab_Motivo_VlUnitario.Visible = False
            End If

            'Como Resultado da Pesquisa são Trazidas as Descrições das Tabelas Estrangeiras, deve-se Atualizar tb os Campos Relativos aos Relacionamentos a partir dos Selects

            If IsNumeric(Rst.Fields("VL_UNITARIO_MOEDA").Value) Then Me.txt_Vl_Unitario_Moeda.Text = Rst.Fields("VL_UNITARIO_MOEDA").Value
            If IsNumeric(Rst.Fields("VL_TOTAL_MOEDA").Value) Then Me.ed_Vl_Total_Item_Moeda.Text = Rst.Fields("VL_TOTAL_MOEDA").Value

            st_Status.Text = "Aguarde... Atualizando Relacionamentos."
            Application.DoEvents()

            'Tabela Principal
            If Not IsDBNull(Rst.Fields("DS_LOGIN").Value) Then Me.lbl_Usuario.Text = Rst.Fields("DS_LOGIN").Value                 'Descrição Chave Estrangeira
            If Not IsDBNull(Rst.Fields("DS_LOGINAT").Value) Then Me.lbl_UsuarioAt.Text = Rst.Fields("DS_LOGINAT").Value              'Descrição Chave Estrangeira
            If Not IsDBNull(Rst.Fields("DS_SERVICO").Value) Then Me.lbl_Servico.Text = Rst.Fields("DS_SERVICO").Value              'Descrição Chave Estrangeira
            If Not IsDBNull(Rst.Fields("DS_TECNICO").Value) Then Me.lbl_Tecnico.Text = Rst.Fields("DS_TECNICO").Value              'Descrição Chave Estrangeira
            If Not IsDBNull(Rst.Fields("DS_TABELA_PRECO").Value) Then Me.lbl_Tabela_Preco_Nome.Text = "Venda Tabela de Preço: " & Rst.Fields("DS_TABELA_PRECO").Value              'Descrição Chave Estrangeira
            If Not IsDBNull(Rst.Fields("DS_DEPARTAMENTO").Value) Then Me.lbl_Departamento.Text = Rst.Fields("DS_DEPARTAMENTO").Value              'Descrição Chave Estrangeira
            If Not IsDBNull(Rst.Fields("DS_SUBDEPARTAMENTO").Value) Then Me.lbl_SubDepartamento.Text = Rst.Fields("DS_SUBDEPARTAMENTO").Value              'Descrição Chave Estrangeira

            ' Only the local reference is released. TbOrdem_ServicoItens itself stays open on the
            ' found row for Calcula_Horas.
            Rst = Nothing

            ' The header is loaded before the totals because Carrega_Totais_Itens reads ed_Pedido,
            ' which the header sets. It also writes the order's quotation into
            ' txt_Vl_Unitario_Moeda, so the value read from the item is kept and put back afterwards.
            Dim Vl_Unitario_Moeda_Temp As String = txt_Vl_Unitario_Moeda.Text
            Carrega_Dados_Cabecalho()
            txt_Vl_Unitario_Moeda.Text = Vl_Unitario_Moeda_Temp
            Carrega_Totais_Itens()

            Controla_Botoes(4)

            frm_Principal.st_Status.Text = "Pronto."
            Loading_Fim()

        Catch ex As Exception
            ' Building the trace from the exception reports where it was thrown. The line number
            ' is 0 when no debug symbols are available.
            Dim st As New StackTrace(True)
            st = New StackTrace(ex, True)

            Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine &
                             "Linha: " & st.GetFrame(0).GetFileLineNumber().ToString, Me.GetType.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the form for a new item while keeping the technician, department and subdepartment.
    ''' With Comando 0 a user request is checked against the buttons and may save first; with 2 the
    ''' item recordset is closed; any other value does neither.
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)

        Dim Tecnico As String

        Dim Departamento,
            DescDepartamento As String

        Dim SubDepartamento,
            DescSubDepartamento As String

        Try

            If frm_Ordem_Servico.ed_Status.Text = "2" Then    'Orçamento Fechado
                Exit Sub
            End If

            st_Status.Text = "Aguarde... Adicionando Novo Registro."
            Application.DoEvents()

            If Comando = 0 Then  'Adicionar Novo Registro
                ' A disabled New button means adding is not allowed right now, so the request is
                ' ignored.
                If btn_Novo.Enabled = False Then Exit Sub
                ' When Editar is disabled a record is being edited, so the user is offered a save
                ' before the form is cleared.
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + vbYesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Call Gravar(0)
                    End If
                End If
            End If
            If Comando = 2 Then
                If TbOrdem_ServicoItens.State = 1 Then TbOrdem_ServicoItens.Close()
            End If

            ' These values are captured before the reset below clears the controls, so they can be
            ' carried into the new item.
            Tecnico = txt_Tecnico.Text

            Departamento = txt_Departamento.Text
            DescDepartamento = lbl_Departamento.Text

            SubDepartamento = txt_SubDepartamento.Text
            DescSubDepartamento = lbl_SubDepartamento.Text

            Type_Cast(Me)
            Formata_Campos()
            Controla_Botoes(1)

            ' Each value is restored only if it is still numeric, so an empty or invalid entry is
            ' not carried over.
            If IsNumeric(Departamento) Then
                txt_Departamento.Text = Departamento
                lbl_Departamento.Text = DescDepartamento
            End If

            If IsNumeric(SubDepartamento) Then
                txt_SubDepartamento.Text = SubDepartamento
                lbl_SubDepartamento.Text = DescSubDepartamento
            End If

            Dim Cancel As New CancelEventArgs
            If IsNumeric(Tecnico) Then
                txt_Tecnico.Text = Tecnico
                ' The technician goes through its own Validating handler, the same path as manual
                ' entry, with a fresh CancelEventArgs whose result is not used here.
                txt_Tecnico_Validating(Me, Cancel)
            End If

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the order number, customer, issue date, payment method, service type and quotation
    ''' from the order form. This happens only when frm_Chamou_Item names frm_Ordem_Servico; for any
    ''' other value nothing changes and ed_Pedido keeps its previous text.
    ''' </summary>
    Private Sub Carrega_Dados_Cabecalho()

        Try

            st_Status.Text = "Aguarde... Carregando dados Padrão."
            Application.DoEvents()

            If frm_Chamou_Item = "frm_Ordem_Servico" Then

                Me.ed_Pedido.Text = frm_Ordem_Servico.lbl_Cod.Text

                Me.ed_Fornecedor.Text = frm_Ordem_Servico.txt_Cliente.Text
                Me.lbl_Fornecedor.Text = frm_Ordem_Servico.txt_Cliente_Digitado.Text
                Me.lab_DtEmissao.Text = frm_Ordem_Servico.txt_DtEmissao.Text
                Me.lab_FrPagto.Text = frm_Ordem_Servico.txt_FrPagto.Text
                Me.lab_Tipo_Atendimento.Text = frm_Ordem_Servico.txt_Tipo_Atendimento.Text
                Me.txt_Vl_Unitario_Moeda.Text = frm_Ordem_Servico.txt_VlCotacao.Text
            ElseIf frm_Chamou_Item = "frm_Ordem_Servico_Simplificado" Then
            End If

            st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the number of items and the sum of their totals for the current order, then reloads
    ''' the grid and reformats the fields.
    ''' </summary>
    Private Sub Carrega_Totais_Itens()

        Dim tb As Recordset
        Dim Db_SELECT As String = Nothing

        Try

            st_Status.Text = "Aguarde... Atualizando Totais dos Itens."
            Application.DoEvents()

            ' An empty Source means the recordset has never been opened with a query, so it is
            ' built once here. Later calls only requery it, so the order number baked into the
            ' first query stays in use.
            If TbOrdem_Servico_Total.Source = "" Then
                tb = TbOrdem_Servico_Total
                If tb.State = 1 Then tb.Close()
                ' ISNULL around COUNT and SUM guarantees one row even for an order with no items,
                ' giving 0 and 0 instead of a null total.
                Db_SELECT = "SELECT ISNULL(COUNT(*),0) AS NR_QUANTIDADE, ISNULL(SUM(VL_TOTAL),0) AS VL_PRODUTOS  " &
                            "FROM DBO.TBL_ORDEM_SERVICO_SERVICOS " &
                            "WHERE (CD_ORDEM = " & CLng(Me.ed_Pedido.Text) & ")"

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbOrdem_Servico_Total, Db_SELECT)

                Db_SELECT = String.Empty
                tb = Nothing
            End If

            With TbOrdem_Servico_Total
                ' Requery re-runs the stored query so items saved since the last call are counted.
                .Requery(-1)
                Me.ed_TotalQuantidade.Text = .Fields("NR_QUANTIDADE").Value
                Me.ed_TotalVl_Produtos.Text = .Fields("VL_PRODUTOS").Value
            End With

            Carrega_Grid_Itens()
            Formata_Campos()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the item quantity to the hours between start and end time, after asking the user. It
    ''' runs only while editing, only once while X_Calculou_Horas is set, and only when both times
    ''' are filled and not midnight.
    ''' </summary>
    Private Sub Calcula_Horas()

        Dim Horaini, Horafim As String
        Dim Minutos As String

        Try

            If btn_Editar.Enabled = True Then Exit Sub
            If X_Calculou_Horas = True Then Exit Sub
            If Trim(txt_Hora_Inicio.Text) = "" Then Exit Sub
            If Trim(txt_HrFim.Text) = "" Then Exit Sub
            If txt_Hora_Inicio.Text = "00:00:00" Or txt_HrFim.Text = "00:00:00" Then Exit Sub

            ' For a saved item, times equal to the stored row mean nothing was edited, so the
            ' question is not asked again. This relies on TbOrdem_ServicoItens still being
            ' positioned on the row Localizar loaded.
            If IsNumeric(lbl_ID.Text) Then
                Dim hora_inicio As String = ""
                If IsDate(TbOrdem_ServicoItens.Fields("HR_INICIO").Value) Then
                    hora_inicio = Format(CDate(TbOrdem_ServicoItens.Fields("HR_INICIO").Value), "HH:mm:ss")
                End If
                Dim hora_fim As String = ""
                If IsDate(TbOrdem_ServicoItens.Fields("HR_FIM").Value) Then
                    hora_fim = Format(CDate(TbOrdem_ServicoItens.Fields("HR_FIM").Value), "HH:mm:ss")
                End If
                If txt_Hora_Inicio.Text = hora_inicio And txt_HrFim.Text = hora_fim Then Exit Sub
            End If

            ' DefaultButton2 makes No the default answer. Answering No leaves the flag unset, so
            ' the question comes back on the next call.
            If MsgBox("Calcular Valor Total de Acordo com as Horas?", MsgBoxStyle.Question + vbYesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub

            X_Calculou_Horas = True

            st_Status.Text = "Aguarde... Calculando Horas."
            Application.DoEvents()

            Horaini = txt_Hora_Inicio.Text
            Horafim = txt_HrFim.Text

            ' Both times convert to the same base date, so an end earlier than the start gives a
            ' negative difference. From 08:00:00 to 10:30:00 DateDiff returns 150 minutes.
            Minutos = DateDiff(DateInterval.Minute, CDate(Horaini), CDate(Horafim), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            If IsNumeric(Minutos) = False Then Minutos = 0
            ' Only a positive difference changes the quantity, so 150 minutes becomes 150 / 60 =
            ' 2.5 hours. A zero or negative span keeps the old quantity, but the morning and
            ' afternoon recalculation below still runs.
            If CDbl(Minutos) > 0 Then

                Minutos = CDbl(Minutos) / 60

                Me.txt_NrQuantidade.Text = Minutos

            End If

            Call ReCalcula_Horas_Manha_Tarde()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub
End Class
