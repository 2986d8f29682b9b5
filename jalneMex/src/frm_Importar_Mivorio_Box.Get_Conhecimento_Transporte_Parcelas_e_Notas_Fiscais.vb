' Each of these methods loads one detail table of freight transport documents from the CnBanco_Box
' connection into a form-level list, keyed by CD_CONHECIMENTO. All of them follow the same steps:
' create a new list, show a status message and pump the message loop, open a client-side read-only
' recordset ordered by CD_CONHECIMENTO, copy each row into a new entity, then close and release
' the recordset. They all use the shared form field TbPesquisa_Dados, so their loads must run one
' after another and never overlap. A failure is passed to Trata_Erros and not rethrown, so the
' caller continues with whatever rows were added before the error.
Imports ADODB
Imports nMivorio.IntegradorAccera
Imports nMivorio.IntegracaoContabil
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Repositorio.Repo
Imports FirebirdSql.Data.FirebirdClient
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Entities.Enums
Imports nMivorio.Configuracoes
Imports nMivorio.Utils


Partial Public Class frm_Importar_Mivorio_Box
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Loads installment rows into Lista_Conhecimento_Transporte_Parcelas. Only DS_PARCELA_EXTENSO
	''' and DS_INTERVALOS_VENCIMENTOS are checked for NULL. A NULL in either leaves the entity's
	''' default value in place. The other columns are copied unchecked, so this loader expects them
	''' to hold values.
	''' </summary>
	Private Sub Get_Conhecimento_Transporte_Parcelas()
		Try
			Dim Entidade As New Conhecimento_Transporte_Parcelas_QE
			' The list is replaced before the query runs. An empty table, or a failure before the
			' first row, therefore leaves an empty list rather than the rows from an earlier run.
			Lista_Conhecimento_Transporte_Parcelas = New List(Of Conhecimento_Transporte_Parcelas_QE)

			TbPesquisa_Dados = New ADODB.Recordset
			Variaveis.st_Status.Text = "Aguarde... Carregando Conhecimentos de Transporte - Detalhamento de Parcelas - PE."
			' DoEvents lets the status bar repaint before the query blocks the UI thread.
			System.Windows.Forms.Application.DoEvents()
			Dim Sql As String = ""

			With TbPesquisa_Dados
				.ActiveConnection = CnBanco_Box
				' With a client-side cursor, ADO supplies a static cursor whatever cursor type is
				' requested, and RecordCount returns the real row count. A server-side cursor can
				' report -1 instead.
				.CursorLocation = CursorLocationEnum.adUseClient
				Sql = "SELECT * FROM DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE_PARCELAS " &
					  "ORDER BY CD_CONHECIMENTO"
				.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

				Sql = String.Empty
				' For an empty result EOF is already true, so this check only skips a loop that
				' would not run anyway.
				If .RecordCount > 0 Then
					While Not .EOF
						Entidade.CD_CONHECIMENTO = .Fields("CD_CONHECIMENTO").Value
						Entidade.NR_PARCELA = .Fields("NR_PARCELA").Value
						Entidade.DT_VENCIMENTO = .Fields("DT_VENCIMENTO").Value
						Entidade.VL_PARCELA = .Fields("VL_PARCELA").Value
						Entidade.DT_CADASTRO = .Fields("DT_CADASTRO").Value
						Entidade.DT_ATUALIZACAO = .Fields("DT_ATUALIZACAO").Value


						If Not IsDBNull(.Fields("DS_PARCELA_EXTENSO").Value) Then Entidade.DS_PARCELA_EXTENSO = .Fields("DS_PARCELA_EXTENSO").Value
						If Not IsDBNull(.Fields("DS_INTERVALOS_VENCIMENTOS").Value) Then Entidade.DS_INTERVALOS_VENCIMENTOS = .Fields("DS_INTERVALOS_VENCIMENTOS").Value

						' The list keeps a reference to the entity, not a copy. That is why a
						' fresh entity is created after each Add.
						Lista_Conhecimento_Transporte_Parcelas.Add(Entidade)

						' If one instance were reused across rows, every list element would point
						' to the same object and show the last row's values. For example, three
						' rows would give three entries all carrying row three's data.
						Entidade = New Conhecimento_Transporte_Parcelas_QE
						.MoveNext()
					End While
				End If
				.Close()
				' The recordset is released so the next loader starts from its own new instance of
				' the shared field.
				TbPesquisa_Dados = Nothing
			End With
		Catch ex As Exception
			' If Open itself failed, the recordset is still closed, so Close is called only when
			' the state is open. The field is not reset to Nothing on this path.
			If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = ObjectStateEnum.adStateOpen Then TbPesquisa_Dados.Close()
			' The error text is built from the exception message and the method name taken through
			' reflection. For example, a failure here is reported with "Natureza do Evento:
			' Get_Conhecimento_Transporte_Parcelas".
			Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
		End Try
	End Sub

	''' <summary>
	''' Loads other-document rows into Lista_Conhecimento_Transporte_Outros_Doc. Unlike the
	''' installment loader, it has no NULL checks at all. Every column, including DS_OUTROS, is
	''' copied as-is, so each must hold a value the entity property accepts.
	''' </summary>
	Public Sub Get_Conhecimento_Transporte_Outros_Doc()
		Try
			Dim Entidade As New Conhecimento_Transporte_Outros_Doc_QE
			Lista_Conhecimento_Transporte_Outros_Doc = New List(Of Conhecimento_Transporte_Outros_Doc_QE)
			TbPesquisa_Dados = New ADODB.Recordset
			Variaveis.st_Status.Text = "Aguarde... Carregando Conhecimentos de Transporte - Detalhamento de Outros Documentos - PE."
			System.Windows.Forms.Application.DoEvents()
			Dim Sql As String = ""

			With TbPesquisa_Dados
				.ActiveConnection = CnBanco_Box
				.CursorLocation = CursorLocationEnum.adUseClient
				Sql = "SELECT * FROM DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE_OUTROS_DOCUMENTOS " &
					  "ORDER BY CD_CONHECIMENTO"
				.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

				Sql = String.Empty
				If .RecordCount > 0 Then
					While Not .EOF
						Entidade.CD_CONHECIMENTO = .Fields("CD_CONHECIMENTO").Value
						Entidade.CD_ITEM = .Fields("CD_ITEM").Value

						Entidade.CD_TIPO_DOCUMENTO = .Fields("CD_TIPO_DOCUMENTO").Value
						Entidade.DS_OUTROS = .Fields("DS_OUTROS").Value
						Entidade.NR_DOCUMENTO = .Fields("NR_DOCUMENTO").Value
						Entidade.DT_EMISSAO = .Fields("DT_EMISSAO").Value
						Entidade.VL_FISCAL = .Fields("VL_FISCAL").Value
						Entidade.DT_CADASTRO = .Fields("DT_CADASTRO").Value
						Entidade.DT_ATUALIZACAO = .Fields("DT_ATUALIZACAO").Value


						' Rows arrive ordered by CD_CONHECIMENTO, so the list keeps the items of
						' each transport document next to each other.
						Lista_Conhecimento_Transporte_Outros_Doc.Add(Entidade)

						Entidade = New Conhecimento_Transporte_Outros_Doc_QE
						.MoveNext()
					End While
				End If
				.Close()
				TbPesquisa_Dados = Nothing
			End With
		Catch ex As Exception
			If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = ObjectStateEnum.adStateOpen Then TbPesquisa_Dados.Close()
			Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
		End Try
	End Sub

	''' <summary>
	''' Loads invoice rows into Lista_Conhecimento_Transporte_Notas_Fiscais. Descriptive and
	''' identifying columns (unit, CFOP, weight, key, tax IDs and similar) are checked for NULL and
	''' keep entity defaults when empty. Keys, dates, document number and monetary values are copied
	''' unchecked.
	''' </summary>
	Public Sub Get_Conhecimento_Transporte_Notas_Fiscais()
		Try
			Dim Entidade As New Conhecimento_Transporte_Notas_Fiscais_QE
			Lista_Conhecimento_Transporte_Notas_Fiscais = New List(Of Conhecimento_Transporte_Notas_Fiscais_QE)
			TbPesquisa_Dados = New ADODB.Recordset
			Variaveis.st_Status.Text = "Aguarde... Carregando Conhecimentos de Transporte - Detalhamento de Notas-Fiscais - PE."
			System.Windows.Forms.Application.DoEvents()
			Dim Sql As String = ""

			With TbPesquisa_Dados
				.ActiveConnection = CnBanco_Box
				.CursorLocation = CursorLocationEnum.adUseClient
				Sql = "SELECT * FROM DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE_NOTAS_FISCAIS " &
					  "ORDER BY CD_CONHECIMENTO"
				.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

				Sql = String.Empty
				If .RecordCount > 0 Then
					While Not .EOF
						Entidade.CD_CONHECIMENTO = .Fields("CD_CONHECIMENTO").Value
						Entidade.CD_ITEM = .Fields("CD_ITEM").Value

						Entidade.CD_ORIGEM = .Fields("CD_ORIGEM").Value
						' Optional columns use the same pattern throughout: read the field once to
						' test for DBNull, then read it again to assign.
						If Not IsDBNull(.Fields("CD_UNIDADE").Value) Then Entidade.CD_UNIDADE = .Fields("CD_UNIDADE").Value

						If Not IsDBNull(.Fields("DS_ENTIDADE").Value) Then Entidade.DS_ENTIDADE = .Fields("DS_ENTIDADE").Value

						Entidade.DT_EMISSAO = .Fields("DT_EMISSAO").Value
						If Not IsDBNull(.Fields("DS_CFOP").Value) Then Entidade.DS_CFOP = .Fields("DS_CFOP").Value

						If Not IsDBNull(.Fields("DS_MEDIDA").Value) Then Entidade.DS_MEDIDA = .Fields("DS_MEDIDA").Value
						If Not IsDBNull(.Fields("DS_MARCA").Value) Then Entidade.DS_MARCA = .Fields("DS_MARCA").Value
						If Not IsDBNull(.Fields("DS_LOCAL").Value) Then Entidade.DS_LOCAL = .Fields("DS_LOCAL").Value
						If Not IsDBNull(.Fields("DS_UF").Value) Then Entidade.DS_UF = .Fields("DS_UF").Value
						If Not IsDBNull(.Fields("DS_PRODUTO_PREDOMINANTE").Value) Then Entidade.DS_PRODUTO_PREDOMINANTE = .Fields("DS_PRODUTO_PREDOMINANTE").Value

						Entidade.DT_EMISSAO = .Fields("DT_EMISSAO").Value

						Entidade.DT_CADASTRO = .Fields("DT_CADASTRO").Value
						Entidade.DT_ATUALIZACAO = .Fields("DT_ATUALIZACAO").Value

						Entidade.NR_DOCUMENTO = .Fields("NR_DOCUMENTO").Value
						If Not IsDBNull(.Fields("NR_PESO").Value) Then Entidade.NR_PESO = .Fields("NR_PESO").Value

						If Not IsDBNull(.Fields("NR_QUANTIDADE").Value) Then Entidade.NR_QUANTIDADE = .Fields("NR_QUANTIDADE").Value
						If Not IsDBNull(.Fields("NR_ROMANEIO").Value) Then Entidade.NR_ROMANEIO = .Fields("NR_ROMANEIO").Value
						If Not IsDBNull(.Fields("NR_PEDIDO").Value) Then Entidade.NR_PEDIDO = .Fields("NR_PEDIDO").Value
						If Not IsDBNull(.Fields("NR_CHAVE_NFE").Value) Then Entidade.NR_CHAVE_NFE = .Fields("NR_CHAVE_NFE").Value
						If Not IsDBNull(.Fields("NR_CPFCNPJ").Value) Then Entidade.NR_CPFCNPJ = .Fields("NR_CPFCNPJ").Value
						If Not IsDBNull(.Fields("NR_PLACA").Value) Then Entidade.NR_PLACA = .Fields("NR_PLACA").Value
						If Not IsDBNull(.Fields("PIN_SUFRAMA").Value) Then Entidade.PIN_SUFRAMA = .Fields("PIN_SUFRAMA").Value

						' The ICMS bases, ICMS amounts, product value and total are copied without
						' NULL checks. Each row must supply all six values.
						Entidade.VL_BASE_ICMS = .Fields("VL_BASE_ICMS").Value
						Entidade.VL_BASE_ICMS_SUBST = .Fields("VL_BASE_ICMS_SUBST").Value
						Entidade.Vl_ICMS = .Fields("Vl_ICMS").Value
						Entidade.Vl_ICMS_SUBST = .Fields("Vl_ICMS_SUBST").Value

						Entidade.VL_PRODUTOS = .Fields("VL_PRODUTOS").Value
						Entidade.VL_TOTAL = .Fields("VL_TOTAL").Value

						If Not IsDBNull(.Fields("NR_IE").Value) Then Entidade.NR_IE = .Fields("NR_IE").Value
						If Not IsDBNull(.Fields("CD_SINTEGRA").Value) Then Entidade.CD_SINTEGRA = .Fields("CD_SINTEGRA").Value

						' The entity is added only after every column is read. If a column fails,
						' that row is not added, but earlier rows stay in the list.
						Lista_Conhecimento_Transporte_Notas_Fiscais.Add(Entidade)

						Entidade = New Conhecimento_Transporte_Notas_Fiscais_QE
						.MoveNext()
					End While
				End If
				.Close()
				TbPesquisa_Dados = Nothing
			End With
		Catch ex As Exception
			If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = ObjectStateEnum.adStateOpen Then TbPesquisa_Dados.Close()
			Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
		End Try
	End Sub

	''' <summary>
	''' Loads cargo quantity rows into Lista_Conhecimento_Transporte_Carga_Qtd. All six columns,
	''' including CD_UNIDADE and NR_QUANTIDADE, are copied without NULL checks. This differs from
	''' the invoice loader, which checks both of those columns.
	''' </summary>
	Private Sub Get_Conhecimento_Transporte_Carga_Qtd()
		Try
			Dim Entidade As New Conhecimento_Transporte_Carga_Qtd_QE
			Lista_Conhecimento_Transporte_Carga_Qtd = New List(Of Conhecimento_Transporte_Carga_Qtd_QE)
			TbPesquisa_Dados = New ADODB.Recordset
			Variaveis.st_Status.Text = "Aguarde... Carregando Conhecimentos de Transporte - Detalhamento de Carga - PE."
			System.Windows.Forms.Application.DoEvents()
			Dim Sql As String = ""

			With TbPesquisa_Dados
				.ActiveConnection = CnBanco_Box
				.CursorLocation = CursorLocationEnum.adUseClient
				Sql = "SELECT * FROM DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE_CARGA_QUANTIDADES " &
					  "ORDER BY CD_CONHECIMENTO"
				.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

				Sql = String.Empty
				If .RecordCount > 0 Then
					While Not .EOF
						Entidade.CD_CONHECIMENTO = .Fields("CD_CONHECIMENTO").Value
						Entidade.CD_ITEM = .Fields("CD_ITEM").Value
						Entidade.CD_UNIDADE = .Fields("CD_UNIDADE").Value
						Entidade.DT_CADASTRO = .Fields("DT_CADASTRO").Value
						Entidade.DT_ATUALIZACAO = .Fields("DT_ATUALIZACAO").Value
						Entidade.NR_QUANTIDADE = .Fields("NR_QUANTIDADE").Value
						' Each row becomes one entry. A document with several quantity lines (for
						' example CD_ITEM 1 and 2) yields two entries sharing the same
						' CD_CONHECIMENTO.
						Lista_Conhecimento_Transporte_Carga_Qtd.Add(Entidade)
						Entidade = New Conhecimento_Transporte_Carga_Qtd_QE
						.MoveNext()
					End While
				End If
				.Close()
				' Releasing the shared field here keeps the error handler of a later loader from
				' acting on this finished recordset.
				TbPesquisa_Dados = Nothing
			End With
		Catch ex As Exception
			If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = ObjectStateEnum.adStateOpen Then TbPesquisa_Dados.Close()
			Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
		End Try
	End Sub

	''' <summary>
	''' Loads value-component rows from the COMPLEMENTAR table into
	''' Lista_Conhecimento_Transporte_Componentes_Valor, with no NULL checks on any column.
	''' </summary>
	Private Sub Get_Conhecimento_Transporte_Componentes_Valor()
		Try
			Dim Entidade As New Conhecimento_Transporte_Componentes_Valor_QE
			Lista_Conhecimento_Transporte_Componentes_Valor = New List(Of Conhecimento_Transporte_Componentes_Valor_QE)
			TbPesquisa_Dados = New ADODB.Recordset
			Variaveis.st_Status.Text = "Aguarde... Carregando Conhecimentos de Transporte - Detalhamento Complementar - PE."
			System.Windows.Forms.Application.DoEvents()
			Dim Sql As String = ""

			With TbPesquisa_Dados
				.ActiveConnection = CnBanco_Box
				.CursorLocation = CursorLocationEnum.adUseClient
				Sql = "SELECT * FROM DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE_COMPLEMENTAR " &
					  "ORDER BY CD_CONHECIMENTO"

				.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
				' Sql is cleared once the recordset has been opened with it. The variable is not
				' read again in this method.
				Sql = String.Empty

				If .RecordCount > 0 Then
					While Not .EOF
						Entidade.CD_CONHECIMENTO = .Fields("CD_CONHECIMENTO").Value
						Entidade.CD_ITEM = .Fields("CD_ITEM").Value
						Entidade.DT_CADASTRO = .Fields("DT_CADASTRO").Value
						Entidade.DT_ATUALIZACAO = .Fields("DT_ATUALIZACAO").Value
						Entidade.DS_COMPONENTE = .Fields("DS_COMPONENTE").Value
						Entidade.VL_COMPONENTE = .Fields("VL_COMPONENTE").Value

						' Component rows stay grouped by CD_CONHECIMENTO because of the ORDER BY.
						' The list order therefore follows the document key, not the order rows
						' were inserted.
						Lista_Conhecimento_Transporte_Componentes_Valor.Add(Entidade)
						Entidade = New Conhecimento_Transporte_Componentes_Valor_QE
						.MoveNext()
					End While
				End If
				.Close()
				TbPesquisa_Dados = Nothing
			End With
		Catch ex As Exception
			' Same cleanup as the other loaders: the recordset is closed only if it is still open,
			' and the error is reported under this method's name.
			If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = ObjectStateEnum.adStateOpen Then TbPesquisa_Dados.Close()
			Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
		End Try
	End Sub
End Class
