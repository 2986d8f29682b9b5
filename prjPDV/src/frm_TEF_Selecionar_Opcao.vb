''' <summary>
''' Shows a grid of options parsed from the shared string Ds_Retorno_SITEF and writes the chosen
''' option's code back into that same variable. On load the string is split on ";" into entries and
''' each entry on ":" into a code and a description, and the grid is bound to the resulting list.
''' Enter or a double-click stores the current row's code and disposes the form. Numpad keys 1 to 9
''' only move the selection to the matching row. Escape sets TefDedicado.X_Continua to 1.
''' </summary>
Public Class frm_TEF_Selecionar_Opcao
	''' <summary>
	''' This is ORed into the window class style so the title-bar close button is disabled.
	''' </summary>
	Private Const CP_NOCLOSE_BUTTON As Integer = &H200

	Protected Overrides ReadOnly Property CreateParams() As CreateParams
		Get
			Dim myCp As CreateParams
			myCp = MyBase.CreateParams
			myCp.ClassStyle = myCp.ClassStyle Or CP_NOCLOSE_BUTTON
			Return myCp
		End Get
	End Property

	''' <summary>
	''' Item type bound to the grid, with one instance per accepted entry holding its code and
	''' description.
	''' </summary>
	Public Class Opcoes
		Public Sub New(Cd_Opcao As String, Ds_Opcao As String)
			Me._Cd_Opcao = Cd_Opcao
			Me._Ds_Opcao = Ds_Opcao
		End Sub

		Private _Cd_Opcao As String
		Public Property CD_OPCAO As String
			Get
				Return _Cd_Opcao
			End Get
			Set(value As String)
				_Cd_Opcao = value
			End Set
		End Property

		Private _Ds_Opcao As String
		Public Property DS_OPCAO As String
			Get
				Return _Ds_Opcao
			End Get
			Set(value As String)
				_Ds_Opcao = value
			End Set
		End Property

    End Class

	Private Sub Selecionar()
		Try
			' If there is no current row, CurrentRow is Nothing and the error is reported through
			' Trata_Erros, so the form stays open and nothing is stored.
			Ds_Retorno_SITEF = dgv_Opcoes.CurrentRow.Cells("CD_OPCAO").Value
			Me.Dispose()
		Catch ex As Exception
			Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
		End Try
	End Sub

    Private Sub frm_TEF_Selecionar_Opcao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
		Call Enter_Tab(Me, e)
	End Sub

    Private Sub frm_TEF_Selecionar_Opcao_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		Try
			dgv_Opcoes.DataSource = Nothing
			' The column is looked up before any data is bound, so it has to exist among the
			' grid's own columns.
			dgv_Opcoes.Columns("CD_OPCAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

			Ds_Retorno_SITEF = Trim(Ds_Retorno_SITEF)

			' For example, "1:Credito;2:Debito;" gives three entries, and the trailing empty one
			' is dropped below because it has no ":".
			Dim Linha() As String = Split(Ds_Retorno_SITEF, ";")
			' The variable is cleared once parsed, so it holds a code again only after Selecionar
			' runs.
			Ds_Retorno_SITEF = ""

			Dim CD_DS() As String

			Dim Opcoes_Menu As New List(Of Opcoes)

			For i As Long = 0 To Linha.Length - 1
				CD_DS = Split(Linha(i), ":")

				' Entries like "A:x" are skipped because the code is not numeric, and for "3:a:b"
				' only "a" is kept as the description.
				If CD_DS.Length > 1 AndAlso IsNumeric(CD_DS(0)) Then
					Opcoes_Menu.Add(New Opcoes(CD_DS(0), CD_DS(1)))
				End If
			Next

			' Turned off before binding so that only the grid's predefined columns are shown.
			dgv_Opcoes.AutoGenerateColumns = False
			dgv_Opcoes.DataSource = Opcoes_Menu

		Catch ex As Exception
			Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
		End Try
	End Sub

    Private Sub dgv_Opcoes_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Opcoes.DoubleClick
		Call Selecionar()
	End Sub

	Private Sub dgv_Opcoes_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Opcoes.KeyDown
		Try
			If e.KeyCode = Keys.Enter Then
				Call Selecionar()
			ElseIf e.KeyCode = Keys.Escape Then
				' The form is not closed or disposed here; only the shared flag changes.
				TefDedicado.X_Continua = 1
			Else
				Select Case e.KeyCode
					Case Keys.NumPad1
						' NumPad n selects row n−1, and the guard ignores keys for rows that don't
						' exist, so pressing 5 with three options does nothing.
						If Me.dgv_Opcoes.RowCount < 1 Then
							Exit Sub
						End If

						dgv_Opcoes.CurrentCell = dgv_Opcoes.Rows(0).Cells("CD_OPCAO")
						dgv_Opcoes.Rows(0).Selected = True

					Case Keys.NumPad2
						If Me.dgv_Opcoes.RowCount < 2 Then
							Exit Sub
						End If

						dgv_Opcoes.CurrentCell = dgv_Opcoes.Rows(1).Cells("CD_OPCAO")
						dgv_Opcoes.Rows(1).Selected = True

					Case Keys.NumPad3
						If Me.dgv_Opcoes.RowCount < 3 Then
							Exit Sub
						End If

						dgv_Opcoes.CurrentCell = dgv_Opcoes.Rows(2).Cells("CD_OPCAO")
						dgv_Opcoes.Rows(2).Selected = True

					Case Keys.NumPad4
						If Me.dgv_Opcoes.RowCount < 4 Then
							Exit Sub
						End If

						dgv_Opcoes.CurrentCell = dgv_Opcoes.Rows(3).Cells("CD_OPCAO")
						dgv_Opcoes.Rows(3).Selected = True

					Case Keys.NumPad5
						If Me.dgv_Opcoes.RowCount < 5 Then
							Exit Sub
						End If

						dgv_Opcoes.CurrentCell = dgv_Opcoes.Rows(4).Cells("CD_OPCAO")
						dgv_Opcoes.Rows(4).Selected = True

					Case Keys.NumPad6
						If Me.dgv_Opcoes.RowCount < 6 Then
							Exit Sub
						End If

						dgv_Opcoes.CurrentCell = dgv_Opcoes.Rows(5).Cells("CD_OPCAO")
						dgv_Opcoes.Rows(5).Selected = True

					Case Keys.NumPad7
						If Me.dgv_Opcoes.RowCount < 7 Then
							Exit Sub
						End If

						dgv_Opcoes.CurrentCell = dgv_Opcoes.Rows(6).Cells("CD_OPCAO")
						dgv_Opcoes.Rows(6).Selected = True

					Case Keys.NumPad8
						If Me.dgv_Opcoes.RowCount < 8 Then
							Exit Sub
						End If

						dgv_Opcoes.CurrentCell = dgv_Opcoes.Rows(7).Cells("CD_OPCAO")
						dgv_Opcoes.Rows(7).Selected = True

					Case Keys.NumPad9
						If Me.dgv_Opcoes.RowCount < 9 Then
							Exit Sub
						End If

						dgv_Opcoes.CurrentCell = dgv_Opcoes.Rows(8).Cells("CD_OPCAO")
						dgv_Opcoes.Rows(8).Selected = True

				End Select
			End If
		Catch ex As Exception
			Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
		End Try
	End Sub
End Class
