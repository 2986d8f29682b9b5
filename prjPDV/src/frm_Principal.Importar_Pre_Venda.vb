' Imports the pre-sale whose code is in Variaveis.Codigo_Pesquisado into the main form's coupon.
' Importar_Pre_Venda reads the pre-sale header with the query from ObterSqlImportacaoPreVenda and
' refuses it when an invoice already references it or another user holds its edit lock. It then
' loads the customer and the item status, opens the coupon, and checks the printer return code for
' each model. After that it marks the pre-sale as status 2, carries over discount and surcharge
' from TBL_PDV, and hands the items to Verifica_Itens_Pre_Venda. When X_Reducao_Z is set, messages
' are suppressed, and a pre-sale with no item rows can be opened and then cancelled instead. State
' is shared through Variaveis, Cd_Pre_Venda, Dados_Lancamento_Importar and the TBL_PDV row for
' st_PDV.Text.
Imports System.Text
Imports ADODB
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Utilitarios.Criptografia
Imports Mivorio.Empresarial.Utilitarios.PDV

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Variáveis/Objetos Locais"

    'Lista para popular os pagamentos do cupom

#End Region

#Region "Funções Básicas PDV"

#Region "Importação DAV"

    ''' <summary>
    ''' X_Cancelar_Pre_Venda is only forwarded to Abrir_Cupom_Global on both opening paths. Every
    ''' refusal ends with Exit Sub, so GravarMD5 and the reset of Codigo_Pesquisado run only when
    ''' the flow reaches the end of the found-pre-sale branch.
    ''' </summary>
    Private Sub Importar_Pre_Venda(ByVal X_Cancelar_Pre_Venda As Boolean)
        Try
            ' Nothing is read or shown when the fiscal printer configuration check fails, not even
            ' the status text.
            If Verifica_Configuracao_ECF() = False Then Exit Sub

            st_Status.Text = "Aguarde... Importando Pré-Venda."

            Dim Rst_DAV As New Recordset
            Dim Rst_PDV_IT As New Recordset

            Dim Sql As String = String.Empty

            Rst_DAV.ActiveConnection = ConexaoBd.CnBanco
            ' A client-side cursor makes ADO fetch the whole result, so RecordCount holds the real
            ' row count that the checks below rely on.
            Rst_DAV.CursorLocation = CursorLocationEnum.adUseClient

            ' Get_DeadLock judges the exception message: True repeats the open with no attempt
            ' limit, while False leaves the loop without another try.
            Do
                Try
                    Rst_DAV.Open(ObterSqlImportacaoPreVenda, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    Exit Do
                Catch ex As Exception
                    If Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, ex.Message) Then
                        Continue Do
                    Else
                        Exit Do
                    End If
                End Try
            Loop

            ' verifica se existe uma pre venda importada para o codigo logado e filial logada
            Dim CdPreVendaGeradaViaNfe = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)($"SELECT CD_LANCAMENTO FROM TBL_NOTAS_FATURAMENTO WHERE CD_STATUS = 2 AND (CD_EMPRESA = {Variaveis.Codigo_Empresa}) AND (CD_FILIAL = {Variaveis.Codigo_Filial}) AND CD_PRE_VENDAS_IMPORTADAS <> '' AND (';' + REPLACE(CD_PRE_VENDAS_IMPORTADAS, ' ', '') + ';') LIKE '%;{Variaveis.Codigo_Pesquisado};%'")

            If Rst_DAV.RecordCount > 0 Then

                ' Either test refuses the import. CD_PRE_VENDA_IMPORTADA is NULL when the subquery
                ' finds no invoice, and IsNumeric is False for DBNull. The invoice query removes
                ' spaces from CD_PRE_VENDAS_IMPORTADAS and wraps it in semicolons. For example,
                ' "12; 345" becomes ";12;345;", which matches '%;345;%' for code 345 but not
                ' '%;34;%' for code 34.
                If IsNumeric(Rst_DAV("CD_PRE_VENDA_IMPORTADA").Value) OrElse CdPreVendaGeradaViaNfe > 0 Then
                    MsgBox("Não é permitida Importação de Pré-venda quando já existe uma NFe vinculada.", vbExclamation, My.Application.Info.Title)
                    Rst_DAV.Close() : Rst_DAV = Nothing
                    Exit Sub
                End If

                'Verifica Edicao Bloqueada
                If Variaveis.X_Bloquear_Registros_Edicao = True Then
                    ' The lock is enforced only when both the lock number and the editing user are
                    ' numeric. A pre-sale with no lock data passes straight through.
                    If IsNumeric(Rst_DAV("NR_REGISTRO_BLOQUEADO_EDICAO").Value) And IsNumeric(Rst_DAV("CD_USUARIO_EDITANDO_REGISTRO").Value) Then
                        ' The empty Then branch lets the user who holds the lock import the
                        ' pre-sale. Any other user is shown that user's login and stopped.
                        If Rst_DAV("CD_USUARIO_EDITANDO_REGISTRO").Value = Variaveis.Codigo_Usuario Then
                        Else
                            st_Status.Text = "Aguarde... Buscando Código Usuário Edição Dados."
                            Dim Cod_Usuario As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_LOGIN", "TBL_USUARIOS", "CD_CODUSUARIO = " & Rst_DAV("CD_USUARIO_EDITANDO_REGISTRO").Value, "", "", False)

                            MsgBox("REGISTRO BLOQUEADO!" & vbCrLf & _
                                   "OS DADOS ATUAIS ESTÃO SENDO EDITADOS POR OUTRO USUÁRIO." & vbCrLf & _
                                   "CÓDIGO USUÁRIO: " & Cod_Usuario, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            Cod_Usuario = Nothing
                            Rst_DAV.Close() : Rst_DAV = Nothing
                            Exit Sub
                        End If
                    End If
                End If

                st_Status.Text = "Aguarde... Pesquisando Entidade da Pré-Venda."
                Dim Rst_Entidade_Pre_Venda As New Recordset

                Rst_Entidade_Pre_Venda.ActiveConnection = ConexaoBd.CnBanco
                Rst_Entidade_Pre_Venda.CursorLocation = CursorLocationEnum.adUseClient

                ' The customer code comes from the pre-sale header, so the entity read here
                ' belongs to the same filtered row.
                Sql = "SELECT CD_ENTIDADE, NR_CPFCNPJ, DS_ENTIDADE, DS_ENDERECO, DS_BAIRRO, DS_UF FROM DBO.SEL_ENTIDADES WHERE CD_ENTIDADE = " & Rst_DAV("CD_CLIENTE").Value
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst_Entidade_Pre_Venda, Sql) : Sql = String.Empty

                ' When no entity row exists, Dados_Lancamento_Importar is not assigned here and
                ' keeps whatever value it already had.
                If Rst_Entidade_Pre_Venda.RecordCount > 0 Then
                    ' Address and district are joined with one space. The final False is passed
                    ' unchanged to the Dados_Importar_Cupom constructor.
                    Dados_Lancamento_Importar = New Dados_Importar_Cupom(Rst_Entidade_Pre_Venda("NR_CPFCNPJ").Value,
                                                                         Rst_Entidade_Pre_Venda("DS_ENTIDADE").Value,
                                                                         Rst_Entidade_Pre_Venda("DS_ENDERECO").Value & " " & Rst_Entidade_Pre_Venda("DS_BAIRRO").Value,
                                                                         Rst_Entidade_Pre_Venda("CD_ENTIDADE").Value,
                                                                         Rst_Entidade_Pre_Venda("DS_UF").Value,
                                                                         False)
                End If

                Rst_Entidade_Pre_Venda.Close() : Rst_Entidade_Pre_Venda = Nothing
                st_Status.Text = "Aguarde... Pesquisando Itens da Pré-Venda."
                Rst_PDV_IT.ActiveConnection = ConexaoBd.CnBanco
                Rst_PDV_IT.CursorLocation = CursorLocationEnum.adUseClient

                ' Only the first item row is examined below, so its CD_STATUS stands for the
                ' status of the whole pre-sale.
                Sql = "SELECT CD_PRE_VENDA, CD_STATUS FROM DBO.SEL_PDV_PRE_VENDA_ITENS WITH (NOLOCK) WHERE CD_PRE_VENDA = " & Variaveis.Codigo_Pesquisado
                Do
                    Try
                        Rst_PDV_IT.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                        Exit Do
                    Catch ex As Exception
                        If Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex.Message) Then
                            Continue Do
                        Else
                            Exit Do
                        End If
                    End Try
                Loop
                'Se Redução Z deixar status original / Fica alterado devido a uma ação anterior ao fechar o dia
                If X_Reducao_Z = True Then
                    ' During a Z reduction, an empty result is queried once more with the same SQL
                    ' before being treated as having no items.
                    If Rst_PDV_IT.RecordCount <= 0 Then
                        If Rst_PDV_IT.State = 1 Then
                            Rst_PDV_IT.Close()
                        End If
                        Sql = "SELECT CD_PRE_VENDA, CD_STATUS FROM DBO.SEL_PDV_PRE_VENDA_ITENS WITH (NOLOCK) WHERE CD_PRE_VENDA = " & Variaveis.Codigo_Pesquisado
                        Do
                            Try
                                ' State 1 is the open state in ADO, and Open fails on a recordset
                                ' that is already open, so it is closed before each retry.
                                If Rst_PDV_IT.State = 1 Then
                                    Rst_PDV_IT.Close()
                                End If
                                Rst_PDV_IT.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                                Exit Do
                            Catch ex As Exception
                                If Get_DeadLock(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, ex.Message) Then
                                    Continue Do
                                Else
                                    Exit Do
                                End If
                            End Try
                        Loop

                    End If
                End If
                Sql = String.Empty
                ' When item rows exist, the normal import runs. With no rows, the Else branch
                ' handles the Z reduction case or reports that the pre-sale was not imported.
                If Rst_PDV_IT.RecordCount > 0 Then
                    Dim Vl_Desconto As String = String.Empty
                    Dim Vl_Acrescimo As String = String.Empty
                    Dim X_SubTotalizado_Cupom As Boolean = False
                    ' Status 2 blocks the import only when TBL_PDV already holds a numeric coupon
                    ' number for this pre-sale. A status-2 pre-sale with no coupon number falls
                    ' through and is imported again.
                    If Rst_PDV_IT("CD_STATUS").Value = 2 Then
                        If IsNumeric(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_PRE_VENDA = " & Rst_PDV_IT("CD_PRE_VENDA").Value, "", "", False)) Then
                            If X_Reducao_Z = False Then
                                MsgBox("PRÉ-VENDA JÁ EMITIDA PARA O CUPOM FISCAL NR.: " & Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_PRE_VENDA = " & Rst_PDV_IT("CD_PRE_VENDA").Value, "", "", False), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            End If
                            ' Resetting Cd_Pre_Venda to 0 keeps the form from treating the refused
                            ' pre-sale as the current one.
                            Cd_Pre_Venda = 0
                            Rst_PDV_IT.Close() : Rst_DAV.Close()
                            Exit Sub
                        End If
                    ElseIf Rst_PDV_IT("CD_STATUS").Value = 4 Then
                        If X_Reducao_Z = False Then
                            MsgBox("PRÉ-VENDA ENCONTRA-SE CANCELADA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        End If
                        Rst_PDV_IT.Close() : Rst_DAV.Close()
                        Exit Sub
                    End If

                    ' Cd_Pre_Venda is assigned before the coupon is opened, so it is already set
                    ' when Abrir_Cupom_Global runs.
                    Cd_Pre_Venda = Rst_PDV_IT("CD_PRE_VENDA").Value
                    Dim Codigo_Pre_Venda As Long = Rst_PDV_IT("CD_PRE_VENDA").Value

                    Abrir_Cupom_Global(X_Cancelar_Pre_Venda)
                    ' Each model has its own success code in Variaveis.iRetorno: 0 for Epson, 1
                    ' for the Pririro, Daruma, Elgin X5 and Sweda models. The other cases listed
                    ' and any unlisted model skip this check, leaving Get_Cupom_Aberto as the only
                    ' gate.
                    Select Case Variaveis.Codigo_Modelo_Impressora
                        Case ModeloImpressora.Pririro
                            If Not Variaveis.iRetorno = 1 Then
                                Pririro_Verifica_iRetorno_Impressora("Abrir Cupom Importar PreVenda - Pririro_FI_AberturaDoDia", False)
                                Rst_PDV_IT.Close() : Rst_DAV.Close()
                                Exit Sub
                            End If
                        Case ModeloImpressora.Schalter
                        Case ModeloImpressora.Daruma
                            If Not Variaveis.iRetorno = 1 Then DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                            If Not Variaveis.iRetorno = 1 Then Rst_PDV_IT.Close() : Rst_DAV.Close() : Exit Sub
                        Case ModeloImpressora.Urano
                        Case ModeloImpressora.Epson
                            If Not Variaveis.iRetorno = 0 Then Epson_Verifica_iRetorno_Impressora("Abrir Cupom Importar PreVenda - EPSON_Obter_Estado_Cupom")
                            If Not Variaveis.iRetorno = 0 Then Rst_PDV_IT.Close() : Rst_DAV.Close() : Exit Sub
                        Case ModeloImpressora.ElginX5
                            If Not Variaveis.iRetorno = 1 Then Elgin_Verifica_iRetorno_Impressora("Abrir Cupom Importar PreVenda - Elgin_VerificaEstadoImpressoraMFD")
                            If Not Variaveis.iRetorno = 1 Then Rst_PDV_IT.Close() : Rst_DAV.Close() : Exit Sub
                        Case ModeloImpressora.Sweda
                            If Not Variaveis.iRetorno = 1 Then Sweda_Verifica_iRetorno_Impressora("Abrir Cupom Importar PreVenda - ECF_VerificaEstadoImpressoraMFD")
                            If Not Variaveis.iRetorno = 1 Then Rst_PDV_IT.Close() : Rst_DAV.Close() : Exit Sub
                        Case ModeloImpressora.ElginFitPadraoFiscnet
                        Case ModeloImpressora.Nfce
                        Case ModeloImpressora.PririroUsb
                            If Not Variaveis.iRetorno = 1 Then
                                Pririro_Verifica_iRetorno_Impressora("Abrir Cupom Importar PreVenda - Pririro_FI_AberturaDoDia", False)
                                Rst_PDV_IT.Close() : Rst_DAV.Close()
                                Exit Sub
                            End If
                    End Select
                    'Verifica se foi aberto cupom Fiscal.
                    If Not Get_Cupom_Aberto(False) Then Rst_PDV_IT.Close() : Rst_DAV.Close() : Exit Sub

                    ' The pre-sale is marked as status 2 only after the coupon is confirmed open.
                    ' This is the status that the coupon-number test above reads.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_PRE_VENDA SET CD_STATUS = 2, CD_STATUS_PDV_STANDALONE = -1 WHERE CD_PRE_VENDA = " & Variaveis.Codigo_Pesquisado)
                    Vl_Desconto = String.Empty
                    ' Discount and surcharge are read from the TBL_PDV row of the current
                    ' terminal. A missing or non-numeric value skips its whole block below.
                    Vl_Desconto = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, _
                                                     "VL_DESCONTO", "TBL_PDV", "CD_PDV = " & st_PDV.Text, "", "", False)

                    Vl_Acrescimo = String.Empty
                    Vl_Acrescimo = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, _
                                                      "VL_ACRESCIMO", "TBL_PDV", "CD_PDV = " & st_PDV.Text, "", "", False)

                    ' Only a positive numeric discount is applied. For example, "0" or an empty
                    ' result changes nothing.
                    If IsNumeric(Vl_Desconto) Then
                        If Vl_Desconto > 0 Then
                            Variaveis.Vl_Desconto = Vl_Desconto
                            Select Case Variaveis.Codigo_Modelo_Impressora
                                Case ModeloImpressora.Pririro
                                    ' The subtotal label text is compared numerically, so the
                                    ' printer subtotal is requested only when the coupon already
                                    ' has a positive subtotal.
                                    If lbl_VlSubTotal_Venda.Text > 0 Then Variaveis.ImpressoraECF.Cupom.SubTotalizar()
                                ' For electronic coupon models, the discount is written back as a
                                ' number with the comma replaced by a dot. For example, 12,5 in a
                                ' comma-decimal culture is stored as 12.5 in the SQL.
                                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                                    RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV SET VL_DESCONTO  = " _
                                                                  & Replace(CDbl(Variaveis.Vl_Desconto), ",", ".") _
                                                                  & "  WHERE CD_PDV = " & st_PDV.Text)
                                    Variaveis.X_Desconto_Importado = True
                                Case ModeloImpressora.PririroUsb
                                    If lbl_VlSubTotal_Venda.Text > 0 Then
                                        Variaveis.iRetorno = Pririro_FI_SubTotalizaCupomMFD()
                                        If Not Variaveis.iRetorno = 1 Then Pririro_Verifica_iRetorno_Impressora("Abrir Cupom Importar PRE VENDA - Pririro_FI_SubTotalizaCupomMFD", False)
                                        ' This flag records a successful USB subtotal so the
                                        ' surcharge block below does not ask the printer to
                                        ' subtotal a second time.
                                        X_SubTotalizado_Cupom = (Variaveis.iRetorno = 1)
                                    End If
                            End Select
                            ' The X_DESCONTO flag and the disabled menu item stop a second
                            ' discount from being entered manually on this coupon.
                            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV SET X_DESCONTO = 1 WHERE CD_PDV = " & st_PDV.Text)
                            mnu_Outras_Funcoes_Desconto.Enabled = False
                            ' The stored discount becomes display text with two decimals and
                            ' thousands grouping. In a comma-decimal culture, 1234.5 becomes
                            ' "1.234,50".
                            Variaveis.Vl_Desconto = Format(CDbl(Variaveis.Vl_Desconto), "#,##0.00")
                            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV SET X_DESCONTO = 1 WHERE CD_PDV = " & st_PDV.Text)
                            mnu_Outras_Funcoes_Desconto.Enabled = False
                            Variaveis.Vl_Desconto = Format(CDbl(Variaveis.Vl_Desconto), "#,##0.00")

                            ' Atualiza_SubTotal is called after the discount value has been
                            ' formatted.
                            Atualiza_SubTotal()

                        End If
                    End If
                    If IsNumeric(Vl_Acrescimo) Then
                        If Vl_Acrescimo > 0 Then
                            ' The previous surcharge is set only when none above zero is recorded
                            ' yet. VB converts "0" to a number for this comparison.
                            If CDbl(Variaveis.Vl_Acrescimo_Anterior) <= "0" Then
                                Variaveis.Vl_Acrescimo_Anterior = Vl_Acrescimo
                            End If
                            Variaveis.Vl_Acrescimo = Vl_Acrescimo
                            Select Case Variaveis.Codigo_Modelo_Impressora
                                Case ModeloImpressora.Pririro
                                    If lbl_VlSubTotal_Venda.Text > 0 Then
                                        ' For the serial Pririro model, the coupon's own
                                        ' SubTotalizado status prevents a second subtotal after
                                        ' the discount block has already run.
                                        If Not Variaveis.ImpressoraECF.Cupom.Status.SubTotalizado Then
                                            Variaveis.ImpressoraECF.Cupom.SubTotalizar()
                                        End If
                                    End If
                                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe
                                    RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV SET VL_ACRESCIMO  = " _
                                                                  & Replace(CDbl(Variaveis.Vl_Acrescimo), ",", ".") _
                                                                  & "  WHERE CD_PDV = " & st_PDV.Text)
                                    Variaveis.X_Acrescimo_Importado = True
                                Case ModeloImpressora.PririroUsb
                                    ' For the USB model, the flag set in the discount block plays
                                    ' the same role. A failed subtotal here ends the import.
                                    If lbl_VlSubTotal_Venda.Text > 0 AndAlso Not X_SubTotalizado_Cupom Then
                                        Variaveis.iRetorno = Pririro_FI_SubTotalizaCupomMFD()
                                        If Not Variaveis.iRetorno = 1 Then
                                            Pririro_Verifica_iRetorno_Impressora("Abrir Cupom Importar DAV - Pririro_FI_SubTotalizaCupomMFD()", False)
                                            Exit Sub
                                        End If
                                    End If
                            End Select

                            ' As with the discount, X_ACRESCIMO and the disabled menu item stop a
                            ' second manual surcharge on this coupon.
                            RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV SET X_ACRESCIMO = 1 WHERE CD_PDV = " & st_PDV.Text)
                            mnu_Outras_Funcoes_Acrescimos.Enabled = False
                            Variaveis.Vl_Acrescimo = Format(CDbl(Variaveis.Vl_Acrescimo), "#,##0.00")
                            Atualiza_SubTotal()

                        End If
                    End If
                    ' The item transfer runs only after the coupon is open and discount and
                    ' surcharge are applied. The payment list and the amount paid are then reset
                    ' for the new coupon.
                    Verifica_Itens_Pre_Venda()
                    'Pagamentos Cupom
                    Pagamentos_Cupom.Clear()
                    'Valor Pago Cupom
                    Vl_Pago_Financeiro = 0
                    Vl_Desconto = Nothing
                    Vl_Acrescimo = Nothing

                    ' SendKeys queues an F5 keystroke to the active window, so that key's handler
                    ' runs after this method returns control to the message loop.
                    SendKeys.Send("{F5}")

                    Rst_PDV_IT.Close() : Rst_PDV_IT = Nothing
                Else
                    ' With no item rows, a Z reduction checks TBL_PDV for a coupon number tied to
                    ' the searched code. If one exists, Cd_Pre_Venda is reset and the method
                    ' exits.
                    If X_Reducao_Z = True Then
                        If IsNumeric(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_PRE_VENDA = " & Variaveis.Codigo_Pesquisado, "", "", False)) Then
                            If X_Reducao_Z = False Then
                                MsgBox("PRÉ-VENDA JÁ EMITIDA PARA O CUPOM FISCAL NR.: " & Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "NR_CUPOM_FISCAL", "TBL_PDV", "CD_PRE_VENDA = " & Rst_PDV_IT("CD_PRE_VENDA").Value, "", "", False), MsgBoxStyle.Exclamation, My.Application.Info.Title)
                            End If
                            Cd_Pre_Venda = 0
                            Exit Sub
                        Else
                            Dim Status_Pre_Venda As String = String.Empty
                            ' The header status is read directly from TBL_PDV_PRE_VENDA, because
                            ' there are no item rows to take it from.
                            Status_Pre_Venda = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_STATUS", "TBL_PDV_PRE_VENDA", "CD_PRE_VENDA = " & Variaveis.Codigo_Pesquisado, "", "", False)
                            If Status_Pre_Venda = 4 Then
                                If X_Reducao_Z = False Then
                                    MsgBox("PRÉ-VENDA ENCONTRA-SE CANCELADA.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                End If
                                Exit Sub
                            Else
                                Cd_Pre_Venda = Variaveis.Codigo_Pesquisado
                                Dim Codigo_Pre_Venda As Long = Variaveis.Codigo_Pesquisado
                                ' A pre-sale that is not cancelled and has no coupon number gets
                                ' the same coupon opening and printer checks as the main path.
                                Abrir_Cupom_Global(X_Cancelar_Pre_Venda)
                                Select Case Variaveis.Codigo_Modelo_Impressora
                                    Case ModeloImpressora.Pririro
                                        If Not Variaveis.iRetorno = 1 Then
                                            Pririro_Verifica_iRetorno_Impressora("Abrir Cupom Importar PreVenda - Pririro_FI_AberturaDoDia", False)
                                            Exit Sub
                                        End If
                                    Case ModeloImpressora.Schalter
                                    Case ModeloImpressora.Daruma
                                        If Not Variaveis.iRetorno = 1 Then DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                                        If Not Variaveis.iRetorno = 1 Then Exit Sub
                                    Case ModeloImpressora.Urano
                                    Case ModeloImpressora.Epson
                                        If Not Variaveis.iRetorno = 0 Then Epson_Verifica_iRetorno_Impressora("Abrir Cupom Importar PreVenda - EPSON_Obter_Estado_Cupom")
                                        If Not Variaveis.iRetorno = 0 Then Exit Sub
                                    Case ModeloImpressora.ElginX5
                                        If Not Variaveis.iRetorno = 1 Then Elgin_Verifica_iRetorno_Impressora("Abrir Cupom Importar PreVenda - Elgin_VerificaEstadoImpressoraMFD")
                                        If Not Variaveis.iRetorno = 1 Then Exit Sub
                                    Case ModeloImpressora.Sweda
                                        If Not Variaveis.iRetorno = 1 Then Sweda_Verifica_iRetorno_Impressora("Abrir Cupom Importar PreVenda - ECF_VerificaEstadoImpressoraMFD")
                                        If Not Variaveis.iRetorno = 1 Then Exit Sub
                                    Case ModeloImpressora.ElginFitPadraoFiscnet
                                    Case ModeloImpressora.Nfce
                                    Case ModeloImpressora.PririroUsb
                                        If Not Variaveis.iRetorno = 1 Then
                                            Pririro_Verifica_iRetorno_Impressora("Abrir Cupom Importar PreVenda - Pririro_FI_AberturaDoDia", False)
                                            Exit Sub
                                        End If
                                End Select
                                'Verifica se foi aberto cupom Fiscal.
                                If Not Get_Cupom_Aberto(False) Then Exit Sub

                                ' The pre-sale is marked as status 2 first, and only then is the
                                ' coupon just opened cancelled with Cancelar_Cupom_Global(True,
                                ' False).
                                RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV_PRE_VENDA SET CD_STATUS = 2, CD_STATUS_PDV_STANDALONE = -1 WHERE CD_PRE_VENDA = " & Variaveis.Codigo_Pesquisado)

                                Cancelar_Cupom_Global(True, False)
                                'Pagamentos Cupom
                                Pagamentos_Cupom.Clear()
                                'Valor Pago Cupom
                                Vl_Pago_Financeiro = 0
                            End If
                        End If
                    End If
                    ' Both no-item outcomes reach this line. Outside a Z reduction, the user is
                    ' told the pre-sale was not imported.
                    Rst_PDV_IT.Close() : Rst_PDV_IT = Nothing
                    If X_Reducao_Z = False Then
                        MsgBox("PRÉ-VENDA NÃO IMPORTADA!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    End If
                End If

                ' GravarMD5 is run for the current terminal's TBL_PDV row, because the import may
                ' have changed its discount and surcharge columns and flags.
                GravarMD5($"CD_PDV = {st_PDV.Text}", "TBL_PDV", "")

                ' Clearing the searched code stops a later call from reusing this pre-sale code.
                Variaveis.Codigo_Pesquisado = 0
            Else
                ' The header query filters by company and branch as well as by code, so a pre-sale
                ' from another branch lands here.
                MsgBox("NENHUMA PRÉ-VENDA COM O CÓDIGO SOLICITADO PARA A FILIAL LOGADA.", vbExclamation, My.Application.Info.Title)
                Rst_DAV.Close() : Rst_DAV = Nothing
                Exit Sub
            End If

            Rst_DAV.Close() : Rst_DAV = Nothing
            Sql = Nothing

        Catch ex As Exception
            ' Any exception not handled earlier is passed to Trata_Erros with this method's name
            ' appended to the message.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Builds the header query for the searched code within the logged company and branch. It adds
    ''' CD_PRE_VENDA_IMPORTADA, a correlated subquery that is non-NULL when an invoice references
    ''' the pre-sale. The values are read from Variaveis at the moment of the call.
    ''' </summary>
    Private Function ObterSqlImportacaoPreVenda() As String
        Dim Sql As New StringBuilder

        Sql.AppendLine("SELECT CD_PRE_VENDA,")
        Sql.AppendLine("       CD_EMPRESA,")
        Sql.AppendLine("       CD_FILIAL,")
        Sql.AppendLine("       CD_CLIENTE,")
        Sql.AppendLine("       NR_REGISTRO_BLOQUEADO_EDICAO,")
        Sql.AppendLine("       CD_USUARIO_EDITANDO_REGISTRO,")
        ' The subquery is inlined in parentheses as a scalar column, so it is evaluated for the
        ' selected pre-sale row.
        Sql.AppendLine($"       ({ObterSubConsultaPreVenda()}) AS CD_PRE_VENDA_IMPORTADA")
        Sql.AppendLine("FROM DBO.TBL_PDV_PRE_VENDA")
        Sql.AppendLine($"WHERE (CD_PRE_VENDA = {Variaveis.Codigo_Pesquisado})")
        Sql.AppendLine($"  AND (CD_EMPRESA = {Variaveis.Codigo_Empresa})")
        Sql.AppendLine($"  AND (CD_FILIAL = {Variaveis.Codigo_Filial})")

        Return Sql.ToString
    End Function

    ''' <summary>
    ''' Returns the correlated subquery text. It is only meaningful inside a query whose FROM clause
    ''' is TBL_PDV_PRE_VENDA, because it references that table's CD_PRE_VENDA.
    ''' </summary>
    Private Function ObterSubConsultaPreVenda() As String
        Dim Sql As New StringBuilder

        Sql.AppendLine("SELECT CD_PRE_VENDA")
        Sql.AppendLine("FROM TBL_NOTAS_FATURAMENTO")
        Sql.AppendLine("WHERE CD_PRE_VENDA = TBL_PDV_PRE_VENDA.CD_PRE_VENDA")
        ' With no wildcards, this LIKE matches only when the whole imported-codes column equals
        ' the code. For example, "345" matches 345, but "12;345" does not; multi-code lists are
        ' caught by the separate semicolon query in Importar_Pre_Venda.
        Sql.AppendLine("OR CD_PRE_VENDAS_IMPORTADAS LIKE TBL_PDV_PRE_VENDA.CD_PRE_VENDA")

        Return Sql.ToString
    End Function

End Class
