<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_TEF_Selecionar_Opcao
    Inherits System.Windows.Forms.Form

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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Me.pnl_Rodape = New System.Windows.Forms.Panel()
		Me.lbl_Informacao = New System.Windows.Forms.Label()
		Me.dgv_Opcoes = New System.Windows.Forms.DataGridView()
		Me.CD_OPCAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.DS_OPCAO = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.pnl_Rodape.SuspendLayout()
		CType(Me.dgv_Opcoes, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'pnl_Rodape
		'
		Me.pnl_Rodape.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.pnl_Rodape.Controls.Add(Me.dgv_Opcoes)
		Me.pnl_Rodape.Controls.Add(Me.lbl_Informacao)
		Me.pnl_Rodape.Dock = System.Windows.Forms.DockStyle.Fill
		Me.pnl_Rodape.Location = New System.Drawing.Point(0, 0)
		Me.pnl_Rodape.Name = "pnl_Rodape"
		Me.pnl_Rodape.Size = New System.Drawing.Size(490, 372)
		Me.pnl_Rodape.TabIndex = 14
		'
		'lbl_Informacao
		'
		Me.lbl_Informacao.BackColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
		Me.lbl_Informacao.Dock = System.Windows.Forms.DockStyle.Top
		Me.lbl_Informacao.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbl_Informacao.ForeColor = System.Drawing.SystemColors.Window
		Me.lbl_Informacao.Location = New System.Drawing.Point(0, 0)
		Me.lbl_Informacao.Name = "lbl_Informacao"
		Me.lbl_Informacao.Size = New System.Drawing.Size(488, 37)
		Me.lbl_Informacao.TabIndex = 16
		Me.lbl_Informacao.Text = "TEF - SELEÇÃO DE OPÇÃO"
		Me.lbl_Informacao.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'dgv_Opcoes
		'
		Me.dgv_Opcoes.BackgroundColor = System.Drawing.SystemColors.Window
		Me.dgv_Opcoes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.dgv_Opcoes.ColumnHeadersVisible = False
		Me.dgv_Opcoes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CD_OPCAO, Me.DS_OPCAO})
		Me.dgv_Opcoes.Dock = System.Windows.Forms.DockStyle.Fill
		Me.dgv_Opcoes.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.dgv_Opcoes.Location = New System.Drawing.Point(0, 37)
		Me.dgv_Opcoes.MultiSelect = False
		Me.dgv_Opcoes.Name = "dgv_Opcoes"
		Me.dgv_Opcoes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.dgv_Opcoes.Size = New System.Drawing.Size(488, 333)
		Me.dgv_Opcoes.TabIndex = 17
		'
		'CD_OPCAO
		'
		Me.CD_OPCAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
		Me.CD_OPCAO.DataPropertyName = "CD_OPCAO"
		DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		Me.CD_OPCAO.DefaultCellStyle = DataGridViewCellStyle1
		Me.CD_OPCAO.HeaderText = "Cód."
		Me.CD_OPCAO.Name = "CD_OPCAO"
		Me.CD_OPCAO.Width = 50
		'
		'DS_OPCAO
		'
		Me.DS_OPCAO.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		Me.DS_OPCAO.DataPropertyName = "DS_OPCAO"
		Me.DS_OPCAO.HeaderText = "Descrição"
		Me.DS_OPCAO.Name = "DS_OPCAO"
		'
		'frm_TEF_Selecionar_Opcao
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.ButtonFace
		Me.ClientSize = New System.Drawing.Size(490, 372)
		Me.ControlBox = False
		Me.Controls.Add(Me.pnl_Rodape)
		Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frm_TEF_Selecionar_Opcao"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "TEF - SELEÇÃO DE OPÇÃO"
		Me.pnl_Rodape.ResumeLayout(False)
		CType(Me.dgv_Opcoes, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents pnl_Rodape As Panel
    Friend WithEvents dgv_Opcoes As DataGridView
    Friend WithEvents CD_OPCAO As DataGridViewTextBoxColumn
    Friend WithEvents DS_OPCAO As DataGridViewTextBoxColumn
    Friend WithEvents lbl_Informacao As Label
End Class
