' Fills the coupon-import form's two grids from the database through the shared CnBanco
' connection. Get_Cupom checks the client field, turns the filter boxes into a WHERE clause, and
' rebuilds the current user's rows in TMP_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS from SEL_PDV. It
' then calls Carrega_Grid to bind that table to dgv_Cupom, and Get_Cupom_Importado to bind already
' referenced coupons to dgv_Cupom_Importado. Carrega_Grid also fills empty carteira, payment and
' seller boxes from the first coupon's PDV record. Each method catches its own exceptions and
' passes them, with its method name, to Trata_Erros, while frm_Principal's status bar shows
' progress.
Imports System.ComponentModel
Imports System.Data.OleDb

Partial Public Class frm_Importar_Cupom
    Inherits System.Windows.Forms.Form

#Region "Declaração das Variáveis do DataSet"
#End Region

    ''' <summary>
    ''' Takes the button and navigator icons from frm_Principal.img_Menus by index; an index outside
    ''' the list raises and ends in the Catch, leaving later buttons without images.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            nav_Bar.ImageList = frm_Principal.img_Menus
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Limpar.Image = frm_Principal.img_Menus.Images(23)
            btn_Gerar_Arquivo.Image = frm_Principal.img_Menus.Images(20)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            btn_Todos.Image = frm_Principal.img_Menus.Images(58)
            btn_Nenhum.Image = frm_Principal.img_Menus.Images(17)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the permission row for this form name and the logged-in user, and marks the window
    ''' title read-only when no write right is set.
    ''' </summary>
    Private Function Get_Permissao_User() As Byte
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões de Acesso."
            ' DoEvents lets the status text repaint before the blocking query runs; the same
            ' pattern precedes each long step in this class.
            Application.DoEvents()
            With TbPermissoes
                .ActiveConnection = CnBanco
                ' define qual cursor sera usando para abrir o recordset
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            ' executa query no banco de dados
            Dim vSql As String = "SELECT * FROM DBO.SEL_PESQUISA_PERMISSOES_USUARIOS WHERE (DS_NOMEFORM = '" + Me.Name + "') AND (CD_CODUSUARIO = " + CStr(Codigo_Usuario) + ")"

            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbPermissoes, vSql)
            vSql = String.Empty

            ' All three flags must be False for the suffix; any one write right keeps the normal
            ' title.
            If (TbPermissoes.Fields("X_INCLUIR").Value = False) And (TbPermissoes.Fields("X_EXCLUIR").Value = False) And (TbPermissoes.Fields("X_ALTERAR").Value = False) Then
                Me.Text = Me.Text + " - SOMENTE LEITURA"
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Binds the current user's temp-table rows to dgv_Cupom and the navigator, then shows their
    ''' summed total; Get_Cupom must have filled the temp table first.
    ''' </summary>
    Private Sub Carrega_Grid()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Carregando Cupons."
            Application.DoEvents()

            Dim TbQuery As ADODB.Recordset
            Dim vSql As String = ""
            Call Loading_Inicia()

            ' Clearing first keeps Fill from appending a second copy of the rows on each search.
            Ds_Titulos.Clear()

            vSql = "SELECT * FROM DBO.TMP_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS WHERE CD_USUARIO = " + CStr(Codigo_Usuario) + " ORDER BY NR_CUPOM_FISCAL DESC"
            ' The OleDb adapter opens its own connection from the ADO connection's string, so it
            ' reads the rows Get_Cupom just wrote through CnBanco.
            Dt_Adapter = New OleDb.OleDbDataAdapter(vSql, CnBanco.ConnectionString)
            Dt_Adapter.Fill(Ds_Titulos, "DBO.TMP_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS")

            Bs_Titulos.DataSource = Ds_Titulos
            Bs_Titulos.DataMember = Ds_Titulos.Tables("DBO.TMP_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS").TableName

            nav_Bar.BindingSource = Bs_Titulos
            dgv_Cupom.DataSource = Bs_Titulos

            ' On an empty result the loading indicator is closed before the message box, and the
            ' default-filling and total steps below are skipped.
            If dgv_Cupom.RowCount <= 0 Then
                Call Loading_Fim()

                MsgBox("Nenhum Registro Localizado!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Carregando Outros Dados dos Cupons."
            Application.DoEvents()

            TbQuery = New ADODB.Recordset
            With TbQuery
                .ActiveConnection = CnBanco
                ' define qual cursor sera usando para abrir o recordset
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            ' executa query no banco de dados
            vSql = "SELECT CD_CARTEIRA, CD_FORMA_PAGAMENTO, CD_VENDEDOR FROM DBO.TBL_PDV WHERE CD_PDV = " & dgv_Cupom.CurrentRow.Cells("CD_PDV").Value
            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, TbQuery, vSql)
            vSql = String.Empty

            If TbQuery.RecordCount > 0 Then
                Dim e As New CancelEventArgs

                ' Only boxes without a numeric value are filled, so codes the user already typed
                ' win; the box's Validating handler is then called directly, as leaving the box
                ' would, and the shared e's Cancel is not read afterwards.
                If Not IsNumeric(txt_Carteira.Text) Then
                    If IsNumeric(TbQuery.Fields("CD_CARTEIRA").Value) Then
                        txt_Carteira.Text = TbQuery.Fields("CD_CARTEIRA").Value
                        txt_Carteira_Validating(Me, e)
                    End If
                End If

                If Not IsNumeric(txt_FrPagto.Text) Then
                    If IsNumeric(TbQuery.Fields("CD_FORMA_PAGAMENTO").Value) Then
                        txt_FrPagto.Text = TbQuery.Fields("CD_FORMA_PAGAMENTO").Value
                        txt_FrPagto_Validating(Me, e)
                    End If
                End If

                If Not IsNumeric(txt_Vendedor.Text) Then
                    If IsNumeric(TbQuery.Fields("CD_VENDEDOR").Value) Then
                        txt_Vendedor.Text = TbQuery.Fields("CD_VENDEDOR").Value
                        txt_Vendedor_Validating(Me, e)
                    End If
                End If
            End If
            TbQuery.Close()
            TbQuery = Nothing

            Call Loading_Fim()

            If dgv_Cupom.RowCount > 0 Then
                ' Compute sums the column over the loaded rows, for example totals 10.50 and 4.50
                ' give 15, shown in the label's default string form.
                lbl_VlPesquisado.Text = CDbl(Ds_Titulos.Tables("DBO.TMP_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS").Compute("Sum(VL_TOTAL_CUPOM)", ""))
            End If

            vSql = String.Empty

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Lists coupons already in SEL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS with status 1 or 2 under
    ''' the same date, value, number, branch and client filters as Get_Cupom, in its own DataSet
    ''' bound to dgv_Cupom_Importado.
    ''' </summary>
    Public Sub Get_Cupom_Importado()
        Try

            Dim vSql As String = ""

            vSql = "(CD_STATUS = 2 OR CD_STATUS = 1) AND (VL_TOTAL_CUPOM > 0)"

            ' The date filter applies only when both the start and the final date are valid
            ' dates.
            If IsDate(txt_DtInicial.Text) AndAlso IsDate(txt_DtFinal.Text) Then
                ' Dates are rewritten as yyyy-MM-dd, e.g. 05/03/2024 becomes '2024-03-05' under
                ' the current culture, so the server reads them regardless of the client's date
                ' format; BETWEEN includes both ends.
                vSql = vSql + " AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" + Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") + "', 102) AND CONVERT(DATETIME, '" + Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") + "', 102))"
            End If

            'VALOR
            If CDbl(txt_VlFinal.Text) > 0 Then
                ' CDbl text uses the culture's decimal comma, so 12,5 becomes 12.5 for SQL.
                vSql = vSql + " AND (VL_TOTAL_CUPOM BETWEEN " + Replace(CDbl(txt_VlInicial.Text), ",", ".") + " AND " + Replace(CDbl(txt_VlFinal.Text), ",", ".") + ")"
            End If

            If Trim(txt_NrDocumento_Final.Text) <> "" Then
                ' Val reads leading digits only, so "12A" gives 12 and an empty start gives 0,
                ' making the range 0 to the final number.
                vSql = vSql + " AND (NR_CUPOM_FISCAL BETWEEN " + CStr(CLng(Val(txt_NrDocumento_Inicial.Text))) + " AND " + CStr(CLng(Val(txt_NrDocumento_Final.Text))) + ")"
            End If

            If IsNumeric(txt_Filial.Text) Then
                vSql = vSql + " AND (CD_FILIAL =" + txt_Filial.Text + ")"
            End If

            If IsNumeric(txt_Entidade.Text) Then
                vSql = vSql + " AND (CD_CLIENTE =" + txt_Entidade.Text + ")"
            End If

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabela Temporária."
            Application.DoEvents()

            Call Loading_Inicia()

            frm_Principal.st_Status.Text = "Aguarde... Carregando Cupons."
            Application.DoEvents()

            Dim vSql2 As String = ""

            Call Loading_Inicia()

            ' A new DataSet and BindingSource on each call replace the earlier binding rather than
            ' adding rows to it.
            Dim Ds_Titulos2 As New Data.DataSet
            Dim Bs_Titulos2 As New BindingSource

            Dim Dt_Adapter2 As OleDbDataAdapter

            Ds_Titulos2.Clear()

            vSql2 = "SELECT * FROM DBO.SEL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS WHERE " + vSql + " ORDER BY NR_CUPOM_FISCAL DESC"

            Dt_Adapter2 = New OleDb.OleDbDataAdapter(vSql2, CnBanco.ConnectionString)
            Dt_Adapter2.Fill(Ds_Titulos2, "DBO.SEL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS")
            Bs_Titulos2.DataSource = Ds_Titulos2
            Bs_Titulos2.DataMember = Ds_Titulos2.Tables("DBO.SEL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS").TableName
            dgv_Cupom_Importado.DataSource = Bs_Titulos2

            Call Loading_Fim()

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for a search: validates, rebuilds the temp table for this user, then refreshes
    ''' both grids.
    ''' </summary>
    Public Sub Get_Cupom()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Gerando Filtros."
            Application.DoEvents()

            ' Clears earlier marks on carteira and payment so only the client check below can
            ' block the search.
            Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "")
            Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "")

            If Not IsNumeric(txt_Entidade.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "O Código do Cliente é Obrigatório.")
            End If

            ' Any field still marked on the form stops the search and moves focus to it.
            If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Válidados. Favor Corrigir!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Call Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If


            Dim vSql As String = ""

            ' Only status 2 coupons with a positive total are candidates, unlike the imported
            ' list, which also takes status 1.
            vSql = "(CD_STATUS = 2) AND (VL_TOTAL_CUPOM > 0)"

            If IsDate(txt_DtInicial.Text) AndAlso IsDate(txt_DtFinal.Text) Then
                vSql = vSql + " AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" + Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") + "', 102) AND CONVERT(DATETIME, '" + Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") + "', 102))"
            End If

            'VALOR
            If CDbl(txt_VlFinal.Text) > 0 Then
                vSql = vSql + " AND (VL_TOTAL_CUPOM BETWEEN " + Replace(CDbl(txt_VlInicial.Text), ",", ".") + " AND " + Replace(CDbl(txt_VlFinal.Text), ",", ".") + ")"
            End If

            If Trim(txt_NrDocumento_Final.Text) <> "" Then
                vSql = vSql + " AND (NR_CUPOM_FISCAL BETWEEN " + CStr(CLng(Val(txt_NrDocumento_Inicial.Text))) + " AND " + CStr(CLng(Val(txt_NrDocumento_Final.Text))) + ")"
            End If

            If IsNumeric(txt_Filial.Text) Then
                vSql = vSql + " AND (CD_FILIAL =" + txt_Filial.Text + ")"
            End If

            If IsNumeric(txt_Entidade.Text) Then
                vSql = vSql + " AND (CD_CLIENTE =" + txt_Entidade.Text + ")"
            End If


            ' Drops any PDV already listed as referenced with status 1 or 2, so a coupon cannot be
            ' offered twice.
            vSql = vSql + " AND CD_PDV NOT IN (SELECT CD_PDV FROM DBO.SEL_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS WHERE CD_STATUS = 1 OR CD_STATUS = 2)"

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabela Temporária."
            Application.DoEvents()

            Call Loading_Inicia()
            ' Deletes only this user's rows, so other users' searches in the shared temp table
            ' stay intact and old results do not pile up.
            CnBanco.Execute("DELETE FROM DBO.TMP_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS WHERE CD_USUARIO  = " + CStr(Codigo_Usuario))

            frm_Principal.st_Status.Text = "Aguarde... Gerando Títulos."
            Application.DoEvents()

            ' Copies the matches into the temp table, writing CD_CLIENTE into CD_ENTIDADE and the
            ' user code as a literal into CD_USUARIO, which Carrega_Grid then filters on.
            CnBanco.Execute("INSERT INTO DBO.TMP_NOTAS_EMITIDAS_CUPONS_REFERENCIADOS " +
                            "(CD_PDV, CD_EMPRESA, CD_FILIAL, CD_IMPRESSORA, DS_IMPRESSORA, NR_SERIE, CD_FORMA_PAGAMENTO, CD_ENTIDADE, DS_ENTIDADE, CD_CARTEIRA, DS_FORMA_PAGAMENTO, DS_CARTEIRA,     CD_USUARIO,         DT_LANCAMENTO, NR_CUPOM_FISCAL, VL_DESCONTO, VL_ACRESCIMO, VL_TOTAL_CUPOM)" +
                            "SELECT                                                   CD_PDV, CD_EMPRESA, CD_FILIAL, CD_IMPRESSORA, DS_IMPRESSORA, NR_SERIE, CD_FORMA_PAGAMENTO, CD_CLIENTE,  DS_ENTIDADE, CD_CARTEIRA, DS_FORMA_PAGAMENTO, DS_CARTEIRA, " + CStr(Codigo_Usuario) + ", DT_LANCAMENTO, NR_CUPOM_FISCAL, VL_DESCONTO, VL_ACRESCIMO, VL_TOTAL_CUPOM FROM DBO.SEL_PDV WHERE " + vSql)

            Call Loading_Fim()

            ' Carrega_Grid must run after the insert, since it reads the table just rebuilt.
            Call Carrega_Grid()

            Call Get_Cupom_Importado()

            ' Resets the selection totals, because the new grid starts with nothing chosen.
            lbl_VlGerar.Text = "0,00"
            lbl_NrDocumentos.Text = "0,00"

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
