' Edits the serial settings for a scale and an optional barcode reader, and saves them to
' ConfigBalanca.xml in the application directory. On load the form reads that file if it exists,
' and otherwise fills in fixed defaults. Confirm rebuilds the file from the text boxes and from
' the model options on frm_Modelo_Balanca, then deletes Sclpars0.sys if it exists. The reader
' checkbox keeps the reader fields enabled only while the reader is active. The file is read back
' by child position, so the writer and the reader must keep the same element order.
Imports System.IO
Imports System.Xml
Public Class frm_Configura_Balanca

    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click

        Try

            Call GravaArquivo_Balanca()

            Me.Close()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Cancelar_Click(sender As Object, e As EventArgs) Handles btn_Cancelar.Click
        ' Cancel disposes the form without writing anything, so any existing file stays unchanged.
        MyBase.Dispose()
    End Sub

    Private Sub frm_Configura_Balanca_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Call Enter_Tab(Me, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Configura_Balanca_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' With no file, the scale gets COM2, 2400 and 2 stop bits, and the reader defaults
            ' depend on the checkbox state the form starts with.
            If File.Exists(My.Application.Info.DirectoryPath & "\ConfigBalanca.xml") = True Then
                Call LerArquivoConfiguracao()
            Else
                txt_NrPorta_Balanca.Text = "COM2"
                txt_NrBoundRate_Balanca.Text = "2400"
                txt_Stop_Bits.Text = "2"
                If X_LeitorBarras_Ativo.Checked = True Then
                    txt_NrPorta_Leitor.Text = "COM3"
                    txt_BoundRate_Leitor.Text = "9600"
                    txt_DataBits_Leitor.Text = "8"
                Else
                    txt_NrPorta_Leitor.Text = ""
                    txt_BoundRate_Leitor.Text = ""
                    txt_DataBits_Leitor.Text = ""
                    txt_NrPorta_Leitor.Enabled = False
                    txt_BoundRate_Leitor.Enabled = False
                    txt_DataBits_Leitor.Enabled = False
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Deletes the file and recreates it on every save rather than editing it in place.
    ''' </summary>
    Public Sub GravaArquivo_Balanca()
        Dim FN As StreamWriter
        Try
            If File.Exists(My.Application.Info.DirectoryPath & "\ConfigBalanca.xml") Then
                File.Delete(My.Application.Info.DirectoryPath & "\ConfigBalanca.xml")
            End If
            FN = File.CreateText(My.Application.Info.DirectoryPath & "\ConfigBalanca.xml")
            ' Both branches write the same seven-element layout in the same order. When the reader
            ' is inactive, its three elements are written empty, and that is how
            ' LerArquivoConfiguracao later works out the checkbox state.
            If X_LeitorBarras_Ativo.Checked = True Then
                FN.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
                FN.WriteLine("<pdv>")
                FN.WriteLine("<balanca>")
                FN.WriteLine("<balanca_porta>" & txt_NrPorta_Balanca.Text & "</balanca_porta>")
                FN.WriteLine("<balanca_boudrate>" & txt_NrBoundRate_Balanca.Text & "</balanca_boudrate>")
                FN.WriteLine("<balanca_stopbits>" & txt_Stop_Bits.Text & "</balanca_stopbits>")
                FN.WriteLine("<leitora_porta>" & txt_NrPorta_Leitor.Text & "</leitora_porta>")
                FN.WriteLine("<leitora_boudrate>" & txt_BoundRate_Leitor.Text & "</leitora_boudrate>")
                FN.WriteLine("<leitora_databits>" & txt_DataBits_Leitor.Text & "</leitora_databits>")
                ' If none of the three model options is checked, balanca_modelo is left out. It is
                ' written last, so positions 0 to 5 never shift.
                If frm_Modelo_Balanca.X_TOLEDO.Checked = True Then
                    FN.WriteLine("<balanca_modelo>TOLEDO</balanca_modelo>")
                ElseIf frm_Modelo_Balanca.X_URANO.Checked = True Then
                    FN.WriteLine("<balanca_modelo>URANO</balanca_modelo>")
                ElseIf frm_Modelo_Balanca.rdbToledoP05.Checked = True Then
                    FN.WriteLine("<balanca_modelo>TOLEDOP05</balanca_modelo>")
                End If
                FN.WriteLine("</balanca>")
                FN.WriteLine("</pdv>")
                FN.Close()
            Else
                FN.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
                FN.WriteLine("<pdv>")
                FN.WriteLine("<balanca>")
                FN.WriteLine("<balanca_porta>" & txt_NrPorta_Balanca.Text & "</balanca_porta>")
                FN.WriteLine("<balanca_boudrate>" & txt_NrBoundRate_Balanca.Text & "</balanca_boudrate>")
                FN.WriteLine("<balanca_stopbits>" & txt_Stop_Bits.Text & "</balanca_stopbits>")
                FN.WriteLine("<leitora_porta></leitora_porta>")
                FN.WriteLine("<leitora_boudrate></leitora_boudrate>")
                FN.WriteLine("<leitora_databits></leitora_databits>")
                If frm_Modelo_Balanca.X_TOLEDO.Checked = True Then
                    FN.WriteLine("<balanca_modelo>TOLEDO</balanca_modelo>")
                ElseIf frm_Modelo_Balanca.X_URANO.Checked = True Then
                    FN.WriteLine("<balanca_modelo>URANO</balanca_modelo>")
                ElseIf frm_Modelo_Balanca.rdbToledoP05.Checked = True Then
                    FN.WriteLine("<balanca_modelo>TOLEDOP05</balanca_modelo>")
                End If
                FN.WriteLine("</balanca>")
                FN.WriteLine("</pdv>")
                FN.Close()
            End If
            ' Sclpars0.sys is removed only after the XML has been written. If writing throws, the
            ' file stays.
            If File.Exists(My.Application.Info.DirectoryPath & "\Sclpars0.sys") Then
                File.Delete(My.Application.Info.DirectoryPath & "\Sclpars0.sys")
            End If
        Catch ex As Exception
            ' FN may still be Nothing if CreateText failed, so closing it is wrapped and its
            ' errors are ignored. The rethrow reaches btn_Confirmar_Click, which reports it
            ' through Trata_Erros and leaves the form open.
            Try
                FN.Close()
            Catch
            End Try
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Maps the children of the first balanca element by position, ignoring their names: 0 is the
    ''' scale port, 1 the baud rate, 2 the stop bits, and 3 to 5 the reader port, baud rate and data
    ''' bits.
    ''' </summary>
    Public Sub LerArquivoConfiguracao()
        Try
            Dim doc As New XmlDocument
            ' Any failure here, such as malformed XML or fewer than six children, is swallowed
            ' silently. Fields assigned before the failure keep their new values and the rest keep
            ' what they had.
            doc.Load(My.Application.Info.DirectoryPath & "\ConfigBalanca.xml")
            Dim root As XmlNode = doc.SelectSingleNode("//balanca")
            If root IsNot Nothing Then
                txt_NrPorta_Balanca.Text = root.ChildNodes.Item(0).InnerText.ToString
                txt_NrBoundRate_Balanca.Text = root.ChildNodes.Item(1).InnerText.ToString
                txt_Stop_Bits.Text = root.ChildNodes.Item(2).InnerText.ToString
                txt_NrPorta_Leitor.Text = root.ChildNodes.Item(3).InnerText.ToString
                txt_BoundRate_Leitor.Text = root.ChildNodes.Item(4).InnerText.ToString
                txt_DataBits_Leitor.Text = root.ChildNodes.Item(5).InnerText.ToString
                ' A non-blank reader port marks the reader active: "COM3" checks the box, while "
                ' " unchecks it. Setting Checked runs X_LeitorBarras_Ativo_CheckedChanged, which
                ' enables the fields or clears and disables them.
                If Trim(txt_NrPorta_Leitor.Text) <> "" Then
                    X_LeitorBarras_Ativo.Checked = True
                Else
                    X_LeitorBarras_Ativo.Checked = False
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub X_LeitorBarras_Ativo_CheckedChanged(sender As Object, e As EventArgs) Handles X_LeitorBarras_Ativo.CheckedChanged
        ' Checking the box re-enables the reader fields but does not restore default values, so
        ' they stay empty until typed in. Unchecking clears them, so the next save writes empty
        ' reader elements.
        If X_LeitorBarras_Ativo.Checked = True Then
            txt_NrPorta_Leitor.Enabled = True
            txt_BoundRate_Leitor.Enabled = True
            txt_DataBits_Leitor.Enabled = True
            txt_NrPorta_Leitor.Focus()
        Else
            txt_NrPorta_Leitor.Text = ""
            txt_BoundRate_Leitor.Text = ""
            txt_DataBits_Leitor.Text = ""
            txt_NrPorta_Leitor.Enabled = False
            txt_BoundRate_Leitor.Enabled = False
            txt_DataBits_Leitor.Enabled = False
        End If
    End Sub
End Class
