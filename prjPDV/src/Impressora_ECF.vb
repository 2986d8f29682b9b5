''' <summary>
''' Printer models as the PDV stores them in Codigo_Modelo_Impressora (the ModeloImpressora
''' codes). Each driver family has several names for the same code; Select Case takes the first.
''' </summary>
Public Enum Impressora_ECF
    Pririro_MP20FI_II = ModeloImpressora.Pririro
    Pririro_MP20FI_II_TH = ModeloImpressora.Pririro
    BemaMP25FIV = ModeloImpressora.Pririro
    BemaMP25FIV_TH = ModeloImpressora.Pririro
    VMC = ModeloImpressora.Schalter
    Daruma_ECF_01 = ModeloImpressora.Daruma
    Daruma_ECF_02 = ModeloImpressora.Daruma
    Urano_ECF_V2_01 = ModeloImpressora.Urano
    Urano_ECF_V2_02 = ModeloImpressora.Urano
    URANO_ECF_V3_01 = ModeloImpressora.Urano
    URANO_ECF_V3_02 = ModeloImpressora.Urano
    Epson_ECF_01 = ModeloImpressora.Epson
    Epson_ECF_02 = ModeloImpressora.Epson
    Elgin_ECF_01 = ModeloImpressora.ElginX5
    Elgin_ECF_02 = ModeloImpressora.ElginX5
    Sweda_ECF_01 = ModeloImpressora.Sweda
    Sweda_ECF_02 = ModeloImpressora.Sweda
    NFCe_SAT = ModeloImpressora.Nfce
    Pririro_ECF_01 = ModeloImpressora.PririroUsb
    Pririro_ECF_02 = ModeloImpressora.PririroUsb
End Enum

''' <summary>
''' Printer models by the driver that opens their management report, under the same
''' Codigo_Modelo_Impressora codes.
''' </summary>
Public Enum Impressoras_Fiscais
    Pririro_MP2100TH_FI = ModeloImpressora.Pririro
    Daruma_DR700 = ModeloImpressora.Daruma
    Pririro_MP2100TH_FI_DLLG2 = ModeloImpressora.Urano
    Epson_TMT20 = ModeloImpressora.Epson
    Elgin_I9 = ModeloImpressora.ElginX5
    Sweda_SI150 = ModeloImpressora.Sweda
    Pririro_MP4000TH_DLLG2_Daruma = ModeloImpressora.ElginFitPadraoFiscnet
End Enum
