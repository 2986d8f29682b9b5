Partial Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

    Friend WithEvents DS_LOGIN_AUTORIZOU_DESCONTO As DataGridViewTextBoxColumn
    Friend WithEvents BTN_EXCLUIR_PRODUTO As DataGridViewButtonColumn
    Friend WithEvents X_PROMOCAO As DataGridViewTextBoxColumn
    Friend WithEvents CD_ID As DataGridViewTextBoxColumn
    Friend WithEvents X_ITEM_CANCELADO As DataGridViewTextBoxColumn
    Friend WithEvents Label35 As Label
End Class
