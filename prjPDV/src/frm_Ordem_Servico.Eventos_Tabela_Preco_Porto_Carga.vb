' Handles keyboard, focus and validation events for the service-order form's price-table, port,
' vessel, cargo and quotation boxes, and fills txt_Carteira and txt_FrPagto with configured
' defaults. Most boxes follow the same trio: GotFocus calls ComFocus with a prompt, LostFocus
' calls SemFocus, and KeyPress replaces the typed character through Numeros, NumerosD or Letras.
' The code fields (price table, origin and destination country) look up their description through
' an ADODB recordset on CnBanco when the box is validated and show it in a label, cancelling the
' focus change when no row matches. Pressing the key held in Cd_Campo_Pesq, or the matching
' button, opens a search form after setting the shared frm_Nome so the calls can be told apart.
' Handlers with a Try block report failures through Trata_Erros instead of letting them escape.
Imports ADODB

Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pressing the key held in Cd_Campo_Pesq opens the same price-table search as the button. The
    ''' KeyEventArgs is handed on as the button handler's EventArgs, which is allowed because
    ''' KeyEventArgs derives from EventArgs.
    ''' </summary>
    Private Sub txt_Tabela_Preco_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Tabela_Preco.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Tabela_Preco_Click(sender, e)
            End If
        Catch ex As Exception
            ' Each Try block reports through Trata_Erros with the exception message, a second line
            ' naming the running handler obtained by reflection, and the form name. The exception
            ' goes no further, so the form stays open after a failure.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Tabela_Preco_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Tabela_Preco.KeyPress
        ' Numeros receives the typed character's integer code and returns a code that replaces the
        ' keystroke, so this box only accepts what Numeros lets through. Every numeric code field
        ' below uses this same pattern.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Turns the typed price-table code into its description. Non-numeric text, including an empty
    ''' box, clears the label and the error mark and lets focus leave. A numeric code with no
    ''' matching row marks the box and cancels, so focus stays until a valid code or non-numeric
    ''' text is entered.
    ''' </summary>
    Private Sub txt_Tabela_Preco_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Tabela_Preco.Validating
        Try
            ' When the text equals txt_DescCampo the lookup is skipped entirely, and the label and
            ' error mark are left as they were.
            If txt_Tabela_Preco.Text = txt_DescCampo Then
                Exit Sub
            End If
            If IsNumeric(txt_Tabela_Preco.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tabela de Preço."
                ' DoEvents lets the status bar repaint before the blocking query runs. The status
                ' text is not reset afterwards in this handler.
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                Dim SQL As String

                With Rst
                    .ActiveConnection = CnBanco
                    ' The cursor is made client-side before opening because ADO then reports an
                    ' exact RecordCount. With a server cursor RecordCount can be -1, and the zero
                    ' test below would miss an empty result.
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' For a typed 5 the query ends with WHERE CD_TABELA_PRECO = 5. The text is
                    ' concatenated directly, so only the IsNumeric test above decides what reaches
                    ' the clause.
                    SQL = "SELECT DS_TABELA_PRECO FROM DBO.TBL_TABELA_PRECOS WHERE CD_TABELA_PRECO = " & txt_Tabela_Preco.Text
                    Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, SQL)
                    SQL = String.Empty

                    ' RecordCount is read right after opening, with no MoveFirst, so a non-zero
                    ' count means the current row is the first match.
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tabela_Preco, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        ' Only the first row's description is shown; any further matching rows are
                        ' ignored.
                        lbl_Tabela_Preco.Text = .Fields("DS_TABELA_PRECO").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tabela_Preco, "")
                    End If
                    .Close()
                End With
                Rst = Nothing
            Else
                lbl_Tabela_Preco.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Tabela_Preco, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Tabela_Preco_Click(sender As System.Object, e As System.EventArgs) Handles btn_Tabela_Preco.Click
        Try
            ' frm_Nome is a shared value assigned before the search opens, so the search can see
            ' which caller started it. Here it is just this form's name, while the country buttons
            ' below add a suffix.
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqTabela_Preco, "frm_Tabela_Precos")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Nr_Atracacao_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Nr_Atracacao.GotFocus
        ' ComFocus receives the box and a prompt text when the box gains focus, and SemFocus
        ' receives the box when it loses focus. Both calls here pass 1 as the last argument.
        Call ComFocus(txt_Nr_Atracacao, "Número da Atracação.", 1)
    End Sub

    Private Sub txt_Nr_Atracacao_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Nr_Atracacao.LostFocus
        Call SemFocus(txt_Nr_Atracacao, 1)
    End Sub

    Private Sub txt_Nr_Atracacao_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Nr_Atracacao.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Nr_Atracacao_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Nr_Atracacao.Validating
        Try
            ' Formata_Campos takes no argument, so leaving this box runs the same form-wide
            ' routine as the other boxes that call it. Unlike the decimal fields, this box has no
            ' txt_DescCampo check before the call.
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Berco_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Berco.GotFocus
        Call ComFocus(txt_Berco, "Número do Berço.", 1)
    End Sub

    Private Sub txt_Berco_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Berco.LostFocus
        Call SemFocus(txt_Berco, 1)
    End Sub

    Private Sub txt_Berco_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Berco.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Berco_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Berco.Validating
        Try
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Pais_De_Orgiem_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Pais_De_Orgiem.GotFocus
        Call ComFocus(txt_Pais_De_Orgiem, "Código do País de Origem.", 1)
    End Sub

    Private Sub txt_Pais_De_Orgiem_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Pais_De_Orgiem.LostFocus
        Call SemFocus(txt_Pais_De_Orgiem, 1)
    End Sub

    Private Sub txt_Pais_De_Orgiem_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Pais_De_Orgiem.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Pais_De_Orgiem_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Pais_De_Orgiem.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Pais_De_Orgiem_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Works like the price-table lookup, but against TBL_ENDERECO_PAIS keyed by CD_PAIS. CD_PAIS
    ''' is selected but only DS_PAIS is read.
    ''' </summary>
    Private Sub txt_Pais_De_Orgiem_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Pais_De_Orgiem.Validating
        Try
            If txt_Pais_De_Orgiem.Text = txt_DescCampo Then
                Exit Sub
            End If
            If IsNumeric(txt_Pais_De_Orgiem.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando País de Origem."
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                Dim SQL As String

                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' For a typed 10 the statement becomes SELECT CD_PAIS, DS_PAIS FROM
                    ' DBO.TBL_ENDERECO_PAIS WHERE (CD_PAIS = 10).
                    SQL = "SELECT CD_PAIS, DS_PAIS " & _
                          "FROM DBO.TBL_ENDERECO_PAIS " & _
                          "WHERE (CD_PAIS = " & txt_Pais_De_Orgiem.Text & ")"
                    Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, SQL)
                    SQL = String.Empty

                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Pais_De_Orgiem, "Nenhum Registro com este Código.")
                        ' Cancelling holds the cursor in the origin-country box while the error
                        ' mark explains why.
                        e.Cancel = True
                    Else
                        lbl_Pais_De_Orgiem.Text = .Fields("DS_PAIS").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Pais_De_Orgiem, "")
                    End If
                    .Close()
                End With
                Rst = Nothing
            Else
                ' A blank or non-numeric entry clears any description left from an earlier valid
                ' code, so the label never shows a country the box no longer holds.
                lbl_Pais_De_Orgiem.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Pais_De_Orgiem, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pais_De_Orgiem_Click(sender As System.Object, e As System.EventArgs) Handles btn_Pais_De_Orgiem.Click
        Try
            ' Origin and destination both open frm_PesqPadrao_Tres_Colunas. In these two calls,
            ' the differing suffix on frm_Nome is the only thing that tells the two lookups apart.
            frm_Nome = Me.Name & "_Pais_Origem"
            Call Centra_Pesquisa(frm_PesqPadrao_Tres_Colunas, frm_Nome)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Porto_De_Origem_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Porto_De_Origem.GotFocus
        Call ComFocus(txt_Porto_De_Origem, "Nome do Porto de Origem.", 1)
    End Sub

    Private Sub txt_Porto_De_Origem_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Porto_De_Origem.LostFocus
        Call SemFocus(txt_Porto_De_Origem, 1)
    End Sub

    Private Sub txt_Porto_De_Origem_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Porto_De_Origem.KeyPress
        ' Letras takes and returns the character itself, whereas Numeros works on its integer
        ' code. This is why the free-text port, nationality, navigation, cargo and Armador boxes
        ' call it without conversion.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Pais_De_Destino_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Pais_De_Destino.GotFocus
        Call ComFocus(txt_Pais_De_Destino, "Código do País de Destino.", 1)
    End Sub

    Private Sub txt_Pais_De_Destino_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Pais_De_Destino.LostFocus
        Call SemFocus(txt_Pais_De_Destino, 1)
    End Sub

    Private Sub txt_Pais_De_Destino_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Pais_De_Destino.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Pais_De_Destino_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Pais_De_Destino.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Pais_De_Destino_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the origin-country handler for txt_Pais_De_Destino and lbl_Pais_De_Destino, with the
    ''' same query, status message pattern and cancel rule. A change to one should usually be made
    ''' to both.
    ''' </summary>
    Private Sub txt_Pais_De_Destino_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Pais_De_Destino.Validating
        Try
            If txt_Pais_De_Destino.Text = txt_DescCampo Then
                Exit Sub
            End If
            If IsNumeric(txt_Pais_De_Destino.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando País de Destino."
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                Dim SQL As String

                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    SQL = "SELECT CD_PAIS, DS_PAIS " & _
                          "FROM DBO.TBL_ENDERECO_PAIS " & _
                          "WHERE (CD_PAIS = " & txt_Pais_De_Destino.Text & ")"
                    Call Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, SQL)
                    SQL = String.Empty

                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Pais_De_Destino, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Pais_De_Destino.Text = .Fields("DS_PAIS").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Pais_De_Destino, "")
                    End If
                    .Close()
                End With
                Rst = Nothing
            Else
                lbl_Pais_De_Destino.Text = ""
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Pais_De_Destino, "")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pais_De_Destino_Click(sender As System.Object, e As System.EventArgs) Handles btn_Pais_De_Destino.Click
        Try
            ' The _Pais_Destino suffix must stay different from the origin suffix, or the two
            ' searches would pass the same frm_Nome.
            frm_Nome = Me.Name & "_Pais_Destino"
            Call Centra_Pesquisa(frm_PesqPadrao_Tres_Colunas, frm_Nome)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Porto_De_Destino_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Porto_De_Destino.GotFocus
        Call ComFocus(txt_Porto_De_Destino, "Nome do Porto de Destino.", 1)
    End Sub

    Private Sub txt_Porto_De_Destino_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Porto_De_Destino.LostFocus
        Call SemFocus(txt_Porto_De_Destino, 1)
    End Sub

    Private Sub txt_Porto_De_Destino_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Porto_De_Destino.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_LOA_GotFocus(sender As Object, e As System.EventArgs) Handles txt_LOA.GotFocus
        ' The decimal boxes (LOA, Carregado, Descarregado, VlCotacao) pass 0 to ComFocus but 1 to
        ' SemFocus. The other boxes in this file pass 1 to both.
        Call ComFocus(txt_LOA, "Valor do LOA.", 0)
    End Sub

    Private Sub txt_LOA_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_LOA.KeyPress
        ' NumerosD also receives Me.ActiveControl.Text, the form's active control rather than the
        ' sender. This means its decision on the key can depend on the text already entered, and
        ' it only works as intended while this box is the active control.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_LOA_LostFocus(sender As Object, e As System.EventArgs) Handles txt_LOA.LostFocus
        Call SemFocus(txt_LOA, 1)
    End Sub

    Private Sub txt_LOA_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_LOA.Validating
        Try
            ' Leaving the box while it holds txt_DescCampo skips Formata_Campos, so that value is
            ' not passed through the formatting.
            If txt_LOA.Text = txt_DescCampo Then
                Exit Sub
            End If
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_IMO_GotFocus(sender As Object, e As System.EventArgs) Handles txt_IMO.GotFocus
        Call ComFocus(txt_IMO, "Número do IMO.", 1)
    End Sub

    Private Sub txt_IMO_LostFocus(sender As Object, e As System.EventArgs) Handles txt_IMO.LostFocus
        Call SemFocus(txt_IMO, 1)
    End Sub

    Private Sub txt_IMO_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_IMO.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_IMO_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_IMO.Validating
        Try
            ' Leaving the IMO box always runs Formata_Campos, with no txt_DescCampo guard.
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Nacionalidade_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Nacionalidade.GotFocus
        Call ComFocus(txt_Nacionalidade, "Nacionalidade.", 1)
    End Sub

    Private Sub txt_Nacionalidade_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Nacionalidade.LostFocus
        Call SemFocus(txt_Nacionalidade, 1)
    End Sub

    Private Sub txt_Nacionalidade_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Nacionalidade.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Navegacao_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Navegacao.GotFocus
        Call ComFocus(txt_Navegacao, "Navegação.", 1)
    End Sub

    Private Sub txt_Navegacao_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Navegacao.LostFocus
        Call SemFocus(txt_Navegacao, 1)
    End Sub

    Private Sub txt_Navegacao_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Navegacao.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Tipo_De_Carga_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Tipo_De_Carga.GotFocus
        Call ComFocus(txt_Tipo_De_Carga, "Tipo da Carga.", 1)
    End Sub

    Private Sub txt_Tipo_De_Carga_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Tipo_De_Carga.LostFocus
        Call SemFocus(txt_Tipo_De_Carga, 1)
    End Sub

    Private Sub txt_Tipo_De_Carga_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Tipo_De_Carga.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Material_Da_Carga_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Material_Da_Carga.GotFocus
        Call ComFocus(txt_Material_Da_Carga, "Material da Carga.", 1)
    End Sub

    Private Sub txt_Material_Da_Carga_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Material_Da_Carga.LostFocus
        Call SemFocus(txt_Material_Da_Carga, 1)
    End Sub

    Private Sub txt_Material_Da_Carga_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Material_Da_Carga.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Carregado_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Carregado.GotFocus
        Call ComFocus(txt_Carregado, "Valor Carregado.", 0)
    End Sub

    Private Sub txt_Carregado_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Carregado.KeyPress
        ' Filters keys the same way as LOA: NumerosD gets the key code and the active control's
        ' current text.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_Carregado_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Carregado.LostFocus
        Call SemFocus(txt_Carregado, 1)
    End Sub

    Private Sub txt_Carregado_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Carregado.Validating
        Try
            If txt_Carregado.Text = txt_DescCampo Then
                Exit Sub
            End If
            ' Runs the shared formatting only after the txt_DescCampo guard, like the other
            ' decimal fields.
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Descarregado_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Descarregado.GotFocus
        Call ComFocus(txt_Descarregado, "Valor Descarregado.", 0)
    End Sub

    Private Sub txt_Descarregado_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Descarregado.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_Descarregado_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Descarregado.LostFocus
        Call SemFocus(txt_Descarregado, 1)
    End Sub

    Private Sub txt_Descarregado_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Descarregado.Validating
        Try
            If txt_Descarregado.Text = txt_DescCampo Then
                Exit Sub
            End If
            ' Same guard-then-format sequence as the loaded amount; the two handlers differ only
            ' in the box they read.
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Contato_Click(sender As System.Object, e As System.EventArgs) Handles btn_Contato.Click
        Try
            ' The contact search needs a client code. A non-numeric txt_Cliente gets an error mark
            ' and the method returns before frm_Nome is set or the search opens.
            If Not IsNumeric(txt_Cliente.Text) Then
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Cliente é Obrigatório")
                Exit Sub
            End If
            frm_Nome = Me.Name
            ' The literal "frm_Contatos" goes to Centra_Pesquisa together with frm_Pesq_Contatos,
            ' the same pattern the price-table button uses with "frm_Tabela_Precos".
            Call Centra_Pesquisa(frm_Pesq_Contatos, "frm_Contatos")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Public, so other code can apply the defaults. It only acts when both txt_Carteira and
    ''' txt_FrPagto are blank after trimming; if either already holds text, neither default is
    ''' applied. Each default is used only if numeric, and its Validating handler is then called
    ''' directly so the same lookup runs as when the user leaves the box.
    ''' </summary>
    Public Sub Busca_Forma_Carteira_Padrao()
        Try
            If Trim(txt_Carteira.Text) = "" And Trim(txt_FrPagto.Text) = "" Then
                ' One CancelEventArgs is shared by both Validating calls, and whatever they set on
                ' it is not read afterwards. A rejected default therefore stays in its box, and
                ' the second default is still tried.
                Dim e As New System.ComponentModel.CancelEventArgs
                If IsNumeric(Cd_Carteira_Padrao) Then
                    txt_Carteira.Text = Cd_Carteira_Padrao
                    ' Me is passed as the sender because the handler is called directly rather
                    ' than raised by the control.
                    Call txt_Carteira_Validating(Me, e)
                End If

                If IsNumeric(Cd_FrPagto_Padrao) Then
                    txt_FrPagto.Text = Cd_FrPagto_Padrao
                    Call txt_FrPagto_Validating(Me, e)
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_VlCotacao_GotFocus(sender As Object, e As System.EventArgs) Handles txt_VlCotacao.GotFocus
        Call ComFocus(txt_VlCotacao, "Valor da Cotação da Moeda.", 0)
    End Sub

    Private Sub txt_VlCotacao_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_VlCotacao.KeyPress
        ' The currency quotation uses the same NumerosD decimal filter as the LOA and the loaded
        ' and unloaded amounts.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlCotacao_LostFocus(sender As Object, e As System.EventArgs) Handles txt_VlCotacao.LostFocus
        Call SemFocus(txt_VlCotacao, 1)
    End Sub

    Private Sub txt_VlCotacao_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_VlCotacao.Validating
        Try
            If txt_VlCotacao.Text = txt_DescCampo Then
                Exit Sub
            End If
            ' Same txt_DescCampo guard and shared formatting as the other decimal boxes; the
            ' quotation value is not otherwise checked here.
            Call Formata_Campos()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Armador_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Armador.GotFocus
        Call ComFocus(txt_Armador, "Armazem de Destino.", 1)
    End Sub

    Private Sub txt_Armador_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Armador.LostFocus
        Call SemFocus(txt_Armador, 1)
    End Sub

    Private Sub txt_Armador_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Armador.KeyPress
        ' Armador is free text filtered through Letras, with no Validating lookup behind it.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Pais_Origem_Carga_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Pais_Origem_Carga.GotFocus
        Call ComFocus(txt_Pais_Origem_Carga, "Código do País de Origem da Carga.", 1)
    End Sub

    Private Sub txt_Pais_Origem_Carga_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Pais_Origem_Carga.LostFocus
        Call SemFocus(txt_Pais_Origem_Carga, 1)
    End Sub

    Private Sub txt_Pais_Origem_Carga_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Pais_Origem_Carga.KeyPress
        ' The cargo's country of origin follows the country-code pattern: keys are filtered by
        ' code through Numeros.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Pais_Origem_Carga_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Pais_Origem_Carga.KeyDown
        Try
            ' The Cd_Campo_Pesq key forwards to the cargo-origin button's Click handler, passing
            ' the KeyEventArgs as its EventArgs just like the other country fields.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Pais_Origem_Carga_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
