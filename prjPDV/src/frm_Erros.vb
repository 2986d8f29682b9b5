' Shows a fixed-size error dialog whose read-only text box holds an error message filled in by the
' caller before the form loads. On load, the text is scanned for a set of English and Portuguese
' database error phrases, and the correction button is enabled only when one of them is present.
' OK closes the dialog by disposing it. Report captures the primary screen to a JPEG in the
' application folder, then passes the error text and frm_Nome to Enviar_Relatorio_Erro before
' disposing.
Imports System.IO
Imports ADODB

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Erros
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btn_OK As System.Windows.Forms.Button  'Botao OK
    Friend WithEvents pic_Erro As System.Windows.Forms.PictureBox  'Picture Box
    Friend WithEvents txt_Erro As System.Windows.Forms.TextBox  'Caixa de Erro
    Friend WithEvents btn_Reportar_Erro As System.Windows.Forms.Button
    Friend WithEvents btn_Corrigir_Problema As System.Windows.Forms.Button
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents st_Status As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnDetalhesErro As System.Windows.Forms.Button

    Dim CnBanco_Limpa As New Connection
    Dim Vetor_Tabela(0) As String : Dim Vetor_View(0) As String

    Public exception As System.Exception

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.pic_Erro = New System.Windows.Forms.PictureBox()
        Me.txt_Erro = New System.Windows.Forms.TextBox()
        Me.btn_Reportar_Erro = New System.Windows.Forms.Button()
        Me.btn_Corrigir_Problema = New System.Windows.Forms.Button()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.st_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnDetalhesErro = New System.Windows.Forms.Button()
        CType(Me.pic_Erro, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(65, 158)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(75, 23)
        Me.btn_OK.TabIndex = 0
        Me.btn_OK.Text = "OK"
        Me.btn_OK.UseVisualStyleBackColor = True
        '
        'pic_Erro
        '
        Me.pic_Erro.Image = My.Resources.Resources.Warning.ToBitmap()
        Me.pic_Erro.Location = New System.Drawing.Point(7, 12)
        Me.pic_Erro.Name = "pic_Erro"
        Me.pic_Erro.Size = New System.Drawing.Size(50, 50)
        Me.pic_Erro.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pic_Erro.TabIndex = 1
        Me.pic_Erro.TabStop = False
        '
        'txt_Erro
        '
        Me.txt_Erro.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Erro.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_Erro.Location = New System.Drawing.Point(65, 12)
        Me.txt_Erro.Multiline = True
        Me.txt_Erro.Name = "txt_Erro"
        Me.txt_Erro.ReadOnly = True
        Me.txt_Erro.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_Erro.Size = New System.Drawing.Size(404, 140)
        Me.txt_Erro.TabIndex = 2
        '
        'btn_Reportar_Erro
        '
        Me.btn_Reportar_Erro.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Reportar_Erro.Location = New System.Drawing.Point(305, 158)
        Me.btn_Reportar_Erro.Name = "btn_Reportar_Erro"
        Me.btn_Reportar_Erro.Size = New System.Drawing.Size(83, 23)
        Me.btn_Reportar_Erro.TabIndex = 3
        Me.btn_Reportar_Erro.Text = "&Reportar Erro"
        Me.btn_Reportar_Erro.UseVisualStyleBackColor = True
        '
        'btn_Corrigir_Problema
        '
        Me.btn_Corrigir_Problema.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Corrigir_Problema.Location = New System.Drawing.Point(146, 158)
        Me.btn_Corrigir_Problema.Name = "btn_Corrigir_Problema"
        Me.btn_Corrigir_Problema.Size = New System.Drawing.Size(153, 23)
        Me.btn_Corrigir_Problema.TabIndex = 4
        Me.btn_Corrigir_Problema.Text = "&Tentar Corrigir o Problema"
        Me.btn_Corrigir_Problema.UseVisualStyleBackColor = True
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.st_Status})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 162)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(513, 22)
        Me.StatusStrip.TabIndex = 5
        Me.StatusStrip.Text = "StatusStrip1"
        Me.StatusStrip.Visible = False
        '
        'st_Status
        '
        Me.st_Status.AutoSize = False
        Me.st_Status.Name = "st_Status"
        Me.st_Status.Size = New System.Drawing.Size(330, 17)
        Me.st_Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnDetalhesErro
        '
        Me.btnDetalhesErro.Location = New System.Drawing.Point(394, 158)
        Me.btnDetalhesErro.Name = "btnDetalhesErro"
        Me.btnDetalhesErro.Size = New System.Drawing.Size(75, 23)
        Me.btnDetalhesErro.TabIndex = 6
        Me.btnDetalhesErro.Text = "Detalhes"
        Me.btnDetalhesErro.UseVisualStyleBackColor = True
        '
        'frm_Erros
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(478, 184)
        Me.Controls.Add(Me.btnDetalhesErro)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.btn_Corrigir_Problema)
        Me.Controls.Add(Me.btn_Reportar_Erro)
        Me.Controls.Add(Me.txt_Erro)
        Me.Controls.Add(Me.pic_Erro)
        Me.Controls.Add(Me.btn_OK)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Erros"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frm_Erros"
        CType(Me.pic_Erro, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' txt_Erro must already hold the message when Load fires, because the button state is decided
    ''' once here and never rechecked.
    ''' </summary>
    Private Sub frm_Erros_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = My.Application.Info.Title

        ' IndexOf is case-sensitive, so "invalid column name" in lower case would leave the button
        ' disabled. The first matching phrase wins, and any text with no phrase falls through to
        ' the Else and disables it.
        If txt_Erro.Text.IndexOf("Invalid column name") >= 0 Then
            btn_Corrigir_Problema.Enabled = True
        ElseIf txt_Erro.Text.IndexOf("Invalid object name") >= 0 Then
            btn_Corrigir_Problema.Enabled = True
        ElseIf txt_Erro.Text.IndexOf("Nome de objeto") >= 0 Then
            btn_Corrigir_Problema.Enabled = True
        ElseIf txt_Erro.Text.IndexOf("O item não pode ser encontrado") >= 0 Then
            btn_Corrigir_Problema.Enabled = True
        ElseIf txt_Erro.Text.IndexOf("Nome de coluna ") >= 0 Then
            btn_Corrigir_Problema.Enabled = True
        ElseIf txt_Erro.Text.IndexOf("erros de ligação") >= 0 Then
            btn_Corrigir_Problema.Enabled = True
        Else
            btn_Corrigir_Problema.Enabled = False
        End If
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Stretches b into a new bitmap without keeping the aspect ratio, so 1920x1080 becomes
    ''' 800x600. The caller owns the result and must dispose it.
    ''' </summary>
    Public Function ResizeBitmap(ByVal b As Bitmap, ByVal nWidth As Integer, ByVal nHeight As Integer) As Bitmap
        Dim result As New Bitmap(nWidth, nHeight)
        Using g As Graphics = Graphics.FromImage(result)
            g.DrawImage(b, 0, 0, nWidth, nHeight)
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Writes the image beside the source, replacing its extension with the format name, so
    ''' C:\img\a.bmp with Jpeg becomes C:\img\a.Jpeg. Any failure, such as a missing file, is
    ''' swallowed and returned as False.
    ''' </summary>
    Public Function ConvertBMP(ByVal BMPFullPath As String, ByVal imgFormat As System.Drawing.Imaging.ImageFormat) As Boolean
        Try
            ' Read from memory, so the source file is free to be overwritten when the format
            ' gives the same name.
            Using img As New Bitmap(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(BMPFullPath)))
            Dim ConvertedFileName As String = System.IO.Path.GetDirectoryName(BMPFullPath)
            ConvertedFileName = System.IO.Path.Combine(ConvertedFileName, System.IO.Path.GetFileNameWithoutExtension(BMPFullPath))
            ConvertedFileName &= "." & imgFormat.ToString()
            img.Save(ConvertedFileName, imgFormat)
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

    Private Sub btn_Reportar_Erro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Reportar_Erro.Click
        Try
            Cursor = Cursors.WaitCursor

            ' Removes the previous capture so each report saves a fresh file under the same fixed
            ' name.
            If File.Exists(My.Application.Info.DirectoryPath & "\Print_Erro.jpeg") Then File.Delete(My.Application.Info.DirectoryPath & "\Print_Erro.jpeg")
            Threading.Thread.Sleep(500)

            Using bmp As New Bitmap(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height, Imaging.PixelFormat.Format32bppArgb)
            Using gr As Graphics = Graphics.FromImage(bmp)
            ' Copies only the primary monitor, from its top-left corner into pixel 0,0 of the
            ' bitmap, so windows on other monitors are not captured.
            gr.CopyFromScreen(Screen.PrimaryScreen.Bounds.X, Screen.PrimaryScreen.Bounds.Y, 0, 0, Screen.PrimaryScreen.Bounds.Size, CopyPixelOperation.SourceCopy)

            bmp.Save(My.Application.Info.DirectoryPath & "\Print_Erro.jpeg", Imaging.ImageFormat.Jpeg)
            Me.ResizeBitmap(bmp, 800, 600).Dispose()
            Threading.Thread.Sleep(500)

            ' The screenshot file is already saved at this point, so it exists on disk when this
            ' call runs.
            Enviar_Relatorio_Erro(Me.txt_Erro.Text, frm_Nome)

            Cursor = Cursors.Default

            End Using
            End Using
            ' Runs only after the capture and report succeed. If anything throws, the catch
            ' restores the cursor and shows the message, and the dialog stays open.
            Me.Dispose()

        Catch ex As System.Exception
            Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Application.Info.Title)
        End Try
    End Sub

    Private Sub btn_Corrigir_Click(sender As Object, e As EventArgs)

        ' Answering No leaves the dialog open, while Yes closes it by disposing.
        If MsgBox("Confirmar Corrigir o Problema?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
            Exit Sub
        End If

        Me.Dispose()
    End Sub
End Class
