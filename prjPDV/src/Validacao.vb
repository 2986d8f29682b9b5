Imports System.ComponentModel.DataAnnotations

Public NotInheritable Class Validacao
    Private Sub New()
    End Sub

    Public Shared Function Validar(obj As Object) As IEnumerable(Of ValidationResult)
        'cria uma lista de regras de validação vazia
        Dim listaValidacoes As New List(Of ValidationResult)

        ' A Nothing obj throws here and goes to Trata_Erros, so the caller gets an empty list.
        Try
            'cria um contexto para a entidade que irá validar
            Dim ctxValidaca = New ValidationContext(obj, Nothing, Nothing)
            ' True makes every validation attribute run, not only Required; the Boolean result is
            ' ignored because failures are collected in the list.
            Validator.TryValidateObject(obj, ctxValidaca, listaValidacoes, True)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, GetType(Validacao).Name, Nothing)
        End Try

        Return listaValidacoes
    End Function

    ''' <summary>
    ''' Returns Nothing when the field has no failure; Campo must match the property name exactly,
    ''' case included.
    ''' </summary>
    Public Shared Function ValidarCampo(Obj As Object, Campo As String) As ValidationResult

        Dim listaValidacoes As New List(Of ValidationResult)

        Try
            'envia o objeto que contem as propriedades a serem validadas
            'no metodo de validacao
            listaValidacoes = Validar(Obj)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, GetType(Validacao).Name, Nothing)
        End Try

        'retorna a primeira mensagem de erro associada ao campo passado
        Return listaValidacoes.Where(Function(v) v.MemberNames.Contains(Campo)).FirstOrDefault
    End Function
End Class
