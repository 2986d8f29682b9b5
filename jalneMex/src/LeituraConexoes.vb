' Registers database connections read from a bracket-sectioned text file as rows of
' TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO. LerArquivo walks the lines in order: a header starts
' a new GerenciadorFirebirdPostgreSql, VerificarCadastroConexao decides whether its name is new,
' and key=value lines then fill it. The password key decrypts through DescriptografarSenha and
' inserts through CadastrarConexao, so keys after it are ignored until the next header.
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.IntegracaoTributario

Public Class LeituraConexoes
    Dim _nomeArquivo As String

	Public Sub New(nomeArquivo As String)
		_nomeArquivo = nomeArquivo
	End Sub

	''' <summary>
	''' Doubles single quotes so the value fits inside a quoted SQL literal; Nothing becomes an
	''' empty string.
	''' </summary>
	Private Shared Function EscaparTexto(valor As String) As String
		Return If(valor, "").Replace("'", "''")
	End Function

	Private Sub CadastrarConexao(conexao As GerenciadorFirebirdPostgreSql)
		Dim SQL As New Text.StringBuilder
		Dim repositorio As New RepositorioBase
		Try
            SQL.AppendLine("INSERT TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO(DS_USUARIO         ,DS_CONEXAO           ,DS_SERVIDOR                  ,NR_PORTA             ,DS_NOME_BANCO        ,DS_SENHA         ,CD_USUARIO      ,CD_USUARIOAT    ,DT_CADASTRO                   ,DT_ATUALIZACAO                )")
			SQL.AppendLine(String.Format("                                           VALUES('{0}','{1}','{2}',{3},'{4}','{5}',{6},{7},'{8}','{9}')",
										EscaparTexto(conexao.Usuario), EscaparTexto(conexao.Descricao), EscaparTexto(conexao.DescricaoServidor), conexao.NumeroPorta, EscaparTexto(conexao.NomeBanco), EscaparTexto(conexao.Senha), Variaveis.Codigo_Usuario, Variaveis.Codigo_Usuario, Date.Now.ToString("s"), Date.Now.ToString("s")))
			repositorio.Query(SQL.ToString)

		Catch ex As Exception
			' Insert failures are only logged, so LerArquivo goes on to the next section.
			Log.GravarLog(String.Format("[CC]Erro: {0}", ex.Message))
		End Try

	End Sub

	''' <summary>
	''' Returns the first standard-output line of sq.exe from the application folder, or Nothing
	''' when that program is absent, which EscaparTexto then stores as an empty password.
	''' </summary>
	Private Function DescriptografarSenha(senhaCriptografada As String) As String
		If IO.File.Exists(My.Application.Info.DirectoryPath & "\sq.exe") Then
			Using Process As New Process

				Process.StartInfo.FileName = My.Application.Info.DirectoryPath & "\sq.exe"
				Process.StartInfo.Arguments = senhaCriptografada & " " & "new" & " " & "parametro"
				Process.StartInfo.UseShellExecute = False
				Process.StartInfo.RedirectStandardOutput = True
				Process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
				Process.StartInfo.CreateNoWindow = False

				Process.Start()

				Return Process.StandardOutput.ReadLine
			End Using
		End If
		Return Nothing
	End Function

	Private Function VerificarCadastroConexao(nomeConexao As String) As Boolean
		Dim SQL As New Text.StringBuilder

		SQL.AppendLine("SELECT ISNULL(CD_CONEXAO,0)")
		SQL.AppendLine("FROM TBL_EMPRESAS_INTEGRACAO_CONEXAO_TRIBUTARIO ")
		SQL.AppendLine(String.Format("WHERE DS_CONEXAO = '{0}'", EscaparTexto(nomeConexao)))

		' True means the section should be collected: the lookup returned zero or less, so no
		' positive code exists for that name.
		Return (Funcoes.retornarValorConsulta(Of Integer)(SQL.ToString, 0, False) <= 0)
	End Function

	Public Sub LerArquivo()

		If IO.File.Exists(_nomeArquivo) Then
			Dim vetorArquivo As String()

			vetorArquivo = IO.File.ReadAllLines(_nomeArquivo, System.Text.Encoding.UTF8)

			Dim conexao As New GerenciadorFirebirdPostgreSql
			Dim cadastrarConexao As Boolean = False

			For Each linha In vetorArquivo
				' Any line containing a bracket opens a section; lines before the first header and
				' lines under already stored names are skipped.
				If linha.Contains("[") Then
					conexao = New GerenciadorFirebirdPostgreSql
					conexao.Descricao = linha.Replace("[", "").Replace("]", "")
					cadastrarConexao = VerificarCadastroConexao(conexao.Descricao)
				Else
					If cadastrarConexao = True Then
						' Unknown keys and lines without '=' match no case and are ignored.
						Dim parametros As String() = linha.Split("="c)

						Select Case parametros(0)
							Case "Servidor"
								conexao.DescricaoServidor = parametros(1)
							Case "PortaConexao"
								conexao.NumeroPorta = CInt(parametros(1))
							Case "ArqBancoDados"
								conexao.NomeBanco = parametros(1)
							Case "UsuarioBancoDados"
								conexao.Usuario = parametros(1)
							Case "SenhaUsuarioBancoDados"
								conexao.Senha = DescriptografarSenha(parametros(1))
								cadastrarConexao = False
								Me.CadastrarConexao(conexao)
						End Select
					End If
				End If
			Next
		End If

	End Sub
End Class
