Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.10.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "Funcionalidade de Salvamento Automático de Minhas Configurações"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:58288/ws_integracao.asmx")>  _
        Public ReadOnly Property jalneMex_nMivorioTributario_Integracao_Mivorio_Tributario() As String
            Get
                Return CType(Me("jalneMex_nMivorioTributario_Integracao_Mivorio_Tributario"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://issdigital.pmcg.ms.gov.br/WsNFe2/LoteRps.jws")>  _
        Public ReadOnly Property jalneMex_nfse_DSFNET_LoteRpsService() As String
            Get
                Return CType(Me("jalneMex_nfse_DSFNET_LoteRpsService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://homologacao.ginfes.com.br//ServiceGinfesImpl")>  _
        Public ReadOnly Property jalneMex_nfse_GINFES_Homologacao_ServiceGinfesImplService() As String
            Get
                Return CType(Me("jalneMex_nfse_GINFES_Homologacao_ServiceGinfesImplService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://producao.ginfes.com.br//ServiceGinfesImpl")>  _
        Public ReadOnly Property jalneMex_nfse_GINFES_Producao_ServiceGinfesImplService() As String
            Get
                Return CType(Me("jalneMex_nfse_GINFES_Producao_ServiceGinfesImplService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.issnetonline.com.br/webserviceabrasf/homologacao/servicos.asmx")>  _
        Public ReadOnly Property jalneMex_nfse_IssNet_Servicos() As String
            Get
                Return CType(Me("jalneMex_nfse_IssNet_Servicos"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.issnetonline.com.br/webservice/wsentrada.asmx")>  _
        Public ReadOnly Property jalneMex_nfse_Nota_Control_Entrada_WsEntrada() As String
            Get
                Return CType(Me("jalneMex_nfse_Nota_Control_Entrada_WsEntrada"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.issnetonline.com.br/webservice/wssaida.asmx")>  _
        Public ReadOnly Property jalneMex_nfse_Nota_Control_Saida_WsSaida() As String
            Get
                Return CType(Me("jalneMex_nfse_Nota_Control_Saida_WsSaida"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.issnetonline.com.br/webservice/WsUtil.asmx")>  _
        Public ReadOnly Property jalneMex_nfse_Nota_Control_URL_WsUtil() As String
            Get
                Return CType(Me("jalneMex_nfse_Nota_Control_URL_WsUtil"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://nfse.itajai.sc.gov.br:8080/nfse_integracao/Services")>  _
        Public ReadOnly Property jalneMex_nfse_Publica_ServicesService() As String
            Get
                Return CType(Me("jalneMex_nfse_Publica_ServicesService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://patosdeminas-mg.treino-issintel.com.br/webservices/abrasf/api")>  _
        Public ReadOnly Property jalneMex_nfse_ISSIntel_IssIntelService() As String
            Get
                Return CType(Me("jalneMex_nfse_ISSIntel_IssIntelService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://homologa.nfse.pmfi.pr.gov.br/nfsews/nfse.asmx")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Foz_Iguacu_NFSEWS() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Foz_Iguacu_NFSEWS"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www1.webiss.com.br/uberaba_wsnfse_homolog/NfseServices.svc")>  _
        Public ReadOnly Property jalneMex_nfse_WebISS_NfseServices() As String
            Get
                Return CType(Me("jalneMex_nfse_WebISS_NfseServices"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://nfehomologacao.saoleopoldo.rs.gov.br/thema-nfse/services/NFSEremessa.NFSEremessaHttpSoap"& _ 
            "11Endpoint/")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Sao_Leopoldo_NFSEremessa() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Sao_Leopoldo_NFSEremessa"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.esnfs.com.br:9444/homologacaows/services/Enfs.EnfsHttpsSoap11Endpoint/")>  _
        Public ReadOnly Property jalneMex_nfse_Equiplano_Enfs() As String
            Get
                Return CType(Me("jalneMex_nfse_Equiplano_Enfs"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.medianeira.pr.gov.br:8080/NFSEWS/Services.svc")>  _
        Public ReadOnly Property jalneMex_nfse_PRONIM_NFSEServices() As String
            Get
                Return CType(Me("jalneMex_nfse_PRONIM_NFSEServices"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.medianeira.pr.gov.br:8080/NFSEWS/Services.svc")>  _
        Public ReadOnly Property jalneMex_nfse_GOVBR1_NFSEServices() As String
            Get
                Return CType(Me("jalneMex_nfse_GOVBR1_NFSEServices"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://www.medianeira.pr.gov.br:8080/NFSEWS/Services.svc")>  _
        Public ReadOnly Property jalneMex_nfse_GOVBR_NFSEServices() As String
            Get
                Return CType(Me("jalneMex_nfse_GOVBR_NFSEServices"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://isseteste.maringa.pr.gov.br/ws/")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Maringa_PR_NfseServicesService() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Maringa_PR_NfseServicesService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://ambienteteste.ijui.rs.gov.br/NFSEWSTESTE/Services.svc")>  _
        Public ReadOnly Property jalneMex_nfse_Dueto_NFSEServices() As String
            Get
                Return CType(Me("jalneMex_nfse_Dueto_NFSEServices"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.gnre.pe.gov.br/gnreWS/services/GnreLoteRecepcao")>  _
        Public ReadOnly Property jalneMex_GNRE_Recepcao_GnreLoteRecepcao() As String
            Get
                Return CType(Me("jalneMex_GNRE_Recepcao_GnreLoteRecepcao"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.gnre.pe.gov.br/gnreWS/services/GnreResultadoLote")>  _
        Public ReadOnly Property jalneMex_gnre_Consulta_GnreResultadoLote() As String
            Get
                Return CType(Me("jalneMex_gnre_Consulta_GnreResultadoLote"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.gnre.pe.gov.br/gnreWS/services/GnreConfigUF")>  _
        Public ReadOnly Property jalneMex_gnre_Configura_UF_GnreConfigUF() As String
            Get
                Return CType(Me("jalneMex_gnre_Configura_UF_GnreConfigUF"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://nfsejuizdefora-teste.pbh.gov.br:443/bhiss-ws/nfse")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Juiz_Fora_MG_NfseWSService() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Juiz_Fora_MG_NfseWSService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://bhissdigital.pbh.gov.br:443/bhiss-ws/nfse")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Belo_Horizonte_MG_NfseWSService() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Belo_Horizonte_MG_NfseWSService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://iss.pontagrossa.pr.gov.br:4431/Homologacao/Services.asmx")>  _
        Public ReadOnly Property jalneMex_nfse_FIntelISS_Services() As String
            Get
                Return CType(Me("jalneMex_nfse_FIntelISS_Services"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://nfsehml.sefaz.salvador.ba.gov.br/EnvioLoteRPS/EnvioLoteRPS.svc")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Salvador_EnvioLoteRPS() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Salvador_EnvioLoteRPS"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://201.57.87.179:9292/ServicoNFSe.asmx")>  _
        Public ReadOnly Property jalneMex_nfse_Agili_ServicoNFSe() As String
            Get
                Return CType(Me("jalneMex_nfse_Agili_ServicoNFSe"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://nfse.goiania.go.gov.br/ws/nfse.asmx")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Goiania_GO_NFSe() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Goiania_GO_NFSe"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://webservice.prefeitura.santana.ap.link3.com.br:2387/nfseWebService")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Santana_AP_NfseWSService() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Santana_AP_NfseWSService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://201.28.69.146:5663/IssWeb-ejb/IssWebWS/IssWebWS")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Macapa_AP_IssWebWS() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Macapa_AP_IssWebWS"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://201.91.17.44:8080/tbw/services/WSEntrada")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Ourinhos_SP_Entrada_WSEntradaService() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Ourinhos_SP_Entrada_WSEntradaService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://201.91.17.44:8080/tbw/services/WSSaida")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Ourinhos_SP_Saida_WSSaidaService() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Ourinhos_SP_Saida_WSSaidaService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://201.91.17.44:8080/tbw/services/WSUtil")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Ourinhos_SP_URL_WSUtilService() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Ourinhos_SP_URL_WSUtilService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.nfeosasco.com.br/EissnfeWebServices/NotaFiscalEletronica.svc")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Osasco_SP_NotaFiscalEletronicaServico() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Osasco_SP_NotaFiscalEletronicaServico"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://187.45.245.217/ws_nfse/nfseservice.svc")>  _
        Public ReadOnly Property jalneMex_nfse_SIMPLISS_NfseService() As String
            Get
                Return CType(Me("jalneMex_nfse_SIMPLISS_NfseService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.nfse.erechim.rs.gov.br:8182/NfseService/NfseService")>  _
        Public ReadOnly Property jalneMex_nfse_Erechim_NfseService() As String
            Get
                Return CType(Me("jalneMex_nfse_Erechim_NfseService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://nfse.sefaz.salvador.ba.gov.br/CONSULTALOTERPS/ConsultaLoteRPS.svc")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Salvador_ConsultaLoteRps_BA_ConsultaLoteRPS() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Salvador_ConsultaLoteRps_BA_ConsultaLoteRPS"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://nfse.sefaz.salvador.ba.gov.br/CONSULTANFSE/ConsultaNfse.svc")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Salvador_ConsultaNfse_BA_ConsultaNfse() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Salvador_ConsultaNfse_BA_ConsultaNfse"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://nfse.sefaz.salvador.ba.gov.br/CONSULTANFSERPS/ConsultaNfseRPS.svc")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Salvador_ConsultaNfseRps_BA_ConsultaNfseRPS() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Salvador_ConsultaNfseRps_BA_ConsultaNfseRPS"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://nfse.sefaz.salvador.ba.gov.br/CONSULTASITUACAOLOTERPS/ConsultaSituacaoLoteRPS.sv"& _ 
            "c")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Salvador_ConsultaSituacaoLoteRPS_BA_ConsultaSituacaoLoteRPS() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Salvador_ConsultaSituacaoLoteRPS_BA_ConsultaSituacaoLoteRPS"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://nfse.sefaz.salvador.ba.gov.br/CONSULTASITUACAONFSE/ConsultaSituacaoNfse.svc")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Salvador_ConsultaSituacaoNfse_BA_ConsultaSituacaoNfse() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Salvador_ConsultaSituacaoNfse_BA_ConsultaSituacaoNfse"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://apps.serra.es.gov.br:8080/tbw/services/WSEntrada")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Serra_ES_Entrada_WSEntradaService() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Serra_ES_Entrada_WSEntradaService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://apps.serra.es.gov.br:8080/tbw/services/WSSaida")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Serra_ES_Saida_WSSaidaService() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Serra_ES_Saida_WSSaidaService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://apps.serra.es.gov.br:8080/tbw/services/WSUtil")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Serra_ES_Util_WSUtilService() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Serra_ES_Util_WSUtilService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://187.72.229.145/wsgovernapatos/Esiat.asmx")>  _
        Public ReadOnly Property jalneMex_nfse_Governa_eSiat() As String
            Get
                Return CType(Me("jalneMex_nfse_Governa_eSiat"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://201.90.79.211:8085/tbw/services/WSSaida")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Birigui_SP_Saida_WSSaidaService() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Birigui_SP_Saida_WSSaidaService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://201.90.79.211:8085/tbw/services/WSEntrada")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Birigui_SP_Entrada_WSEntradaService() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Birigui_SP_Entrada_WSEntradaService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://nfse-hom.procempa.com.br:443/bhiss-ws/nfse")>  _
        Public ReadOnly Property jalneMex_nfse_Nota_Legal_NfseWSService() As String
            Get
                Return CType(Me("jalneMex_nfse_Nota_Legal_NfseWSService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://nfse.recife.pe.gov.br/WSNacional/nfse_v01.asmx")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Recife_PE_Nfse_v01() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Recife_PE_Nfse_v01"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://54.232.86.91/issonline/servlet/anfse")>  _
        Public ReadOnly Property jalneMex_nfse_ISS_OnLine_Nfse() As String
            Get
                Return CType(Me("jalneMex_nfse_ISS_OnLine_Nfse"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://wsnfsev1homologacao.natal.rn.gov.br:8443/axis2/services/NfseWSServiceV1/")>  _
        Public ReadOnly Property jalneMex_nfse_Proprio_Natal_RN_NfseWSServiceV1() As String
            Get
                Return CType(Me("jalneMex_nfse_Proprio_Natal_RN_NfseWSServiceV1"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://wsnfsehomologa.vitoria.es.gov.br/NotaFiscalService.asmx")>  _
        Public ReadOnly Property jalneMex_nfse_ISISS_NotaFiscalService() As String
            Get
                Return CType(Me("jalneMex_nfse_ISISS_NotaFiscalService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://nfse.alegrete.rs.gov.br/webservice/index/homologacao")>  _
        Public ReadOnly Property jalneMex_nfse_DBSELLER_DBSellerService() As String
            Get
                Return CType(Me("jalneMex_nfse_DBSELLER_DBSellerService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://homologa.nfse.araucaria.pr.gov.br/nfsews/nfse.asmx")>  _
        Public ReadOnly Property jalneMex_nfse_NFSe_NET_NFSEWS() As String
            Get
                Return CType(Me("jalneMex_nfse_NFSe_NET_NFSEWS"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://testenfse.abase.com.br/webservice/nfsews.asmx")>  _
        Public ReadOnly Property jalneMex_nfse_ABASE_NFSeWS() As String
            Get
                Return CType(Me("jalneMex_nfse_ABASE_NFSeWS"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://200.162.29.193:8082/axis2/services/eISSWService.eISSWServiceHttpSoap11Endpoint/")>  _
        Public ReadOnly Property jalneMex_nfse_e_ISS_eISSWService() As String
            Get
                Return CType(Me("jalneMex_nfse_e_ISS_eISSWService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:28080/e-nfs_canoas/servlet/arecepcionarloterps")>  _
        Public ReadOnly Property jalneMex_nfse_abaco_arecepcionarloterps_RecepcionarLoteRPS() As String
            Get
                Return CType(Me("jalneMex_nfse_abaco_arecepcionarloterps_RecepcionarLoteRPS"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:28080/e-nfs_canoas/servlet/aconsultarsituacaoloterps")>  _
        Public ReadOnly Property jalneMex_nfse_abaco_aconsultarsituacaoloterps_ConsultarSituacaoLoteRps() As String
            Get
                Return CType(Me("jalneMex_nfse_abaco_aconsultarsituacaoloterps_ConsultarSituacaoLoteRps"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:28080/e-nfs_canoas/servlet/aconsultarnfseporrps")>  _
        Public ReadOnly Property jalneMex_nfse_abaco_aconsultarnfseporrps_ConsultarNfsePorRps() As String
            Get
                Return CType(Me("jalneMex_nfse_abaco_aconsultarnfseporrps_ConsultarNfsePorRps"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:28080/e-nfs_canoas/servlet/aconsultarnfse")>  _
        Public ReadOnly Property jalneMex_nfse_abaco_aconsultarnfse_ConsultarNfse() As String
            Get
                Return CType(Me("jalneMex_nfse_abaco_aconsultarnfse_ConsultarNfse"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:28080/e-nfs_canoas/servlet/aconsultarloterps")>  _
        Public ReadOnly Property jalneMex_nfse_abaco_aconsultarloterps_ConsultarLoteRps() As String
            Get
                Return CType(Me("jalneMex_nfse_abaco_aconsultarloterps_ConsultarLoteRps"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://127.0.0.1:28080/e-nfs_canoas/servlet/acancelarnfse")>  _
        Public ReadOnly Property jalneMex_nfse_abaco_acancelarnfse_CancelarNfse() As String
            Get
                Return CType(Me("jalneMex_nfse_abaco_acancelarnfse_CancelarNfse"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.mgmtributacao.com.br:443/issqn/wservice/wsnfeenvia.php")>  _
        Public ReadOnly Property jalneMex_nfse_mgm_envio_webservice() As String
            Get
                Return CType(Me("jalneMex_nfse_mgm_envio_webservice"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.mgmtributacao.com.br:443/issqn/wservice/wsnfecancela.php")>  _
        Public ReadOnly Property jalneMex_nfse_mgm_cancela_webservice() As String
            Get
                Return CType(Me("jalneMex_nfse_mgm_cancela_webservice"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://www.mgmtributacao.com.br:443/issqn/wservice/wsnfeconsulta.php")>  _
        Public ReadOnly Property jalneMex_nfse_mgm_consulta_webservice() As String
            Get
                Return CType(Me("jalneMex_nfse_mgm_consulta_webservice"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://webservices.sef.sc.gov.br/wsDfeSiv/BlocoX.asmx")>  _
        Public ReadOnly Property jalneMex_WSTransmissaoBlocoX_BlocoX() As String
            Get
                Return CType(Me("jalneMex_WSTransmissaoBlocoX_BlocoX"),String)
            End Get
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.jalneMex.My.MySettings
            Get
                Return Global.jalneMex.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
