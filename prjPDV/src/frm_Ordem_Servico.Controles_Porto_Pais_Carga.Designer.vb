Partial Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

    Friend WithEvents txt_Pais_De_Destino As System.Windows.Forms.TextBox
    Friend WithEvents btn_Pais_De_Destino As System.Windows.Forms.Button
    Friend WithEvents lbl_Pais_De_Destino As System.Windows.Forms.Label
    Friend WithEvents pnl_Porto_De_Origem As System.Windows.Forms.Panel
    Friend WithEvents label_Porto_De_Origem As System.Windows.Forms.Label
    Friend WithEvents txt_Porto_De_Origem As System.Windows.Forms.TextBox
    Friend WithEvents pnl_Pais_De_Origem As System.Windows.Forms.Panel
    Friend WithEvents label_Pais_De_Orgiem As System.Windows.Forms.Label
    Friend WithEvents txt_Pais_De_Orgiem As System.Windows.Forms.TextBox
    Friend WithEvents btn_Pais_De_Orgiem As System.Windows.Forms.Button
    Friend WithEvents lbl_Pais_De_Orgiem As System.Windows.Forms.Label
    Friend WithEvents pnl_Berco As System.Windows.Forms.Panel
    Friend WithEvents label_Berco As System.Windows.Forms.Label
    Friend WithEvents txt_Berco As System.Windows.Forms.TextBox
    Friend WithEvents pnl_Nr_Atracacao As System.Windows.Forms.Panel
    Friend WithEvents label_Nr_Atracacao As System.Windows.Forms.Label
    Friend WithEvents txt_Nr_Atracacao As System.Windows.Forms.TextBox
    Friend WithEvents pnl_IMO As System.Windows.Forms.Panel
    Friend WithEvents label_IMO As System.Windows.Forms.Label
    Friend WithEvents txt_IMO As System.Windows.Forms.TextBox
    Friend WithEvents btn_Contato As System.Windows.Forms.Button
    Friend WithEvents pnl_Armador As System.Windows.Forms.Panel
    Friend WithEvents label_Armador As System.Windows.Forms.Label
    Friend WithEvents txt_Armador As System.Windows.Forms.TextBox
    Friend WithEvents pnl_Porto_Destino_Carga As System.Windows.Forms.Panel
    Friend WithEvents label_Porto_Destino_Carga As System.Windows.Forms.Label
    Friend WithEvents txt_Porto_Destino_Carga As System.Windows.Forms.TextBox
    Friend WithEvents pnl_Pais_Destino_Carga As System.Windows.Forms.Panel
    Friend WithEvents label_Pais_Destino_Carga As System.Windows.Forms.Label
    Friend WithEvents txt_Pais_Destino_Carga As System.Windows.Forms.TextBox
    Friend WithEvents btn_Pais_Destino_Carga As System.Windows.Forms.Button
    Friend WithEvents lbl_Pais_Destino_Carga As System.Windows.Forms.Label
    Friend WithEvents pnl_Porto_Origem_Carga As System.Windows.Forms.Panel
    Friend WithEvents label_Porto_Origem_Carga As System.Windows.Forms.Label
    Friend WithEvents txt_Porto_Origem_Carga As System.Windows.Forms.TextBox
    Friend WithEvents pnl_Pais_Origem_Carga As System.Windows.Forms.Panel
    Friend WithEvents label_Pais_Origem_Carga As System.Windows.Forms.Label
    Friend WithEvents txt_Pais_Origem_Carga As System.Windows.Forms.TextBox
    Friend WithEvents btn_Pais_Origem_Carga As System.Windows.Forms.Button
    Friend WithEvents lbl_Pais_Origem_Carga As System.Windows.Forms.Label
    Friend WithEvents pnl_Moeda As System.Windows.Forms.Panel
    Friend WithEvents txt_Moeda As System.Windows.Forms.TextBox
End Class
