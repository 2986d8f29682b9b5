/*
 * Stand-in for the vendor device DLLs (Windows drivers of fiscal printers, the SAT device, cash
 * drawer, scales and the card-payment client, none of which can be had here), with the functions
 * of theirs that the parts call.
 * Every exported function ignores its arguments, prints nothing, talks to no device and returns
 * the code the vendor documents as success, so that the program's own code runs on past the call
 * (the exceptions are noted at their section). The output buffers that the program parses are filled
 * in the layout it reads (BEMAFI32 below); the others are left as the caller passed them.
 * Texts returned by value are heap copies, which the Mono marshaller frees. Built by
 * vendor-dlls.targets (imported by prjPDV.vbproj, nConfigECFPDV.vbproj and their tests) into
 * libvendordlls.so, beside which each DLL name is a link to it (dllsat.dll for Mivorio.dll too), so
 * that every name reaches one library and its state.
 */
#include <stdlib.h>
#include <stdarg.h>
#include <string.h>
#include <strings.h>
#include <stdio.h>
#include <time.h>
#include <fcntl.h>
#include <termios.h>
#include <unistd.h>

#define R(code, name) int name(void) { return code; }
#define S(text, name) char *name(void) { return strdup(text); }


/* BEMAFI32.DLL (Pririro_FI_*): 1 is success */
R(1, Pririro_FI_EspelhoMFD)
R(1, Pririro_FI_AcionaGuilhotinaMFD)
R(1, Pririro_FI_ProgramaIdAplicativoMFD)
R(1, Pririro_FI_ImprimeConfiguracoesImpressora)
R(1, Pririro_FI_ArquivoMFDPath)
R(1, Pririro_FI_DownloadMFD)
R(1, Pririro_FI_ConfiguraCodigoBarrasMFD)
R(1, Pririro_FI_CodigoBarrasEAN13MFD)
R(1, Pririro_FI_FormatoDadosMFD)
R(1, Pririro_FI_CancelaCupomCV0909)
R(1, Pririro_FI_ProgramaHorarioVerao)
R(1, Pririro_FI_ProgramaArredondamento)
R(1, Pririro_FI_ProgramaTruncamento)
R(1, Pririro_FI_CancelaItemGenerico)
R(1, Pririro_FI_VerificaTotalizadoresNaoFiscais)
R(1, Pririro_FI_AcionaGaveta)
R(1, Pririro_FI_FechaPortaSerial)
R(1, Pririro_FI_VerificaImpressoraLigada)
R(1, Pririro_FI_AberturaDoDia)
R(1, Pririro_FI_AcrescimoDescontoItemMFD)
R(1, Pririro_FI_CancelaRecebimentoNaoFiscalMFD)
R(1, Pririro_FI_VerificaTotalizadoresNaoFiscaisMFD)
R(1, Pririro_FI_VerificaRelatorioGerencialMFD)
R(1, Pririro_FI_LeituraMemoriaFiscalDataMFD)
R(1, Pririro_FI_LeituraMemoriaFiscalReducaoMFD)
R(1, Pririro_FI_LeituraMemoriaFiscalSerialDataMFD)
R(1, Pririro_FI_LeituraMemoriaFiscalSerialReducaoMFD)
R(1, Pririro_FI_CancelaAcrescimoDescontoItemMFD)
R(1, Pririro_FI_SubTotalizaCupomMFD)

/* BEMAFI32.DLL answers that the program parses. A VB Declare passes a ByVal String as a buffer
 * the caller filled with blanks (Space(n)); the answer is copied over its start, cut to its length
 * and never NUL-terminated, so that the caller's blanks stay behind it as a device's padding does.
 * The device is plain: serial PRIRIRO0000000000001, no reduction pending; it keeps the receipt
 * it is told to open, sell, pay and close or cancel (below), the grand total and the day's totals
 * of what it sold (per rate, discounts, surcharges, cancellations, per payment form), its
 * reduction counter (CRZ), its COO, which each document it issues takes, its receipt counter
 * (CCF), its non-fiscal counter (GNF), whether a management report is open, and its last
 * reduction, yesterday at the start, which Pririro_FI_ReducaoZ records and moves on to now.
 * The grand total and the counters outlast the program, as a printer keeps them: bemafi32.gt in
 * the working folder (as dllsat.ncfe is kept) holds them, read as the library loads and written
 * as they change. */
static void put(char *b, const char *s)
{
    size_t n, m;
    if (!b) return;
    n = strlen(b); m = strlen(s);
    memcpy(b, s, m < n ? m : n);
}

static int crz = 1, coo = 1, ccf, relatorio;
static time_t ultima_z;
static void guarda(void);

static const char *quando(time_t t, const char *formato)
{
    static char s[32];
    strftime(s, sizeof s, formato, localtime(&t));
    return s;
}
static const char *hoje(const char *formato) { return quando(time(NULL), formato); }
static const char *ultima(const char *formato) { return quando(ultima_z ? ultima_z : time(NULL) - 86400, formato); }
static const char *numero(const char *formato, int n) { static char s[16]; snprintf(s, sizeof s, formato, n); return s; }

#define SERIE "PRIRIRO0000000000001"
#define ZEROS18 "000000000000000000"

int Pririro_FI_NumeroSerieMFD(char *s) { put(s, SERIE); return 1; }
int Pririro_FI_VerificaZPendente(char *s) { put(s, "0"); return 1; }
int Pririro_FI_ModeloImpressora(char *s) { put(s, "PRIRIRO MP-4000 TH FI"); return 1; }
int Pririro_FI_MarcaModeloTipoImpressoraMFD(char *marca, char *modelo, char *tipo)
{ put(marca, "PRIRIRO"); put(modelo, "MP-4000 TH FI"); put(tipo, "ECF-IF"); return 1; }
int Pririro_FI_VersaoFirmwareCV0909(char *s) { put(s, "010000"); return 1; }
/* dataUsuario and dataSWBasico: ddMMyyyyHHmmss; MFAdicional: blank, none */
int Pririro_FI_DataHoraGravacaoUsuarioSWBasicoMFAdicional(char *usuario, char *sb, char *mf)
{ put(usuario, "01012020000000"); put(sb, "01012020000000"); put(mf, " "); return 1; }
/* ACK 6; ST1 bit 1 (2) while a receipt is open (below), no other status bit set */
static int aberto;
static int estado(int *ack, int *st1, int *st2, int *st3)
{ if (ack) *ack = 6; if (st1) *st1 = aberto ? 2 : 0; if (st2) *st2 = 0; if (st3) *st3 = 0; return 1; }
int Pririro_FI_RetornoImpressora(int *a, int *s1, int *s2) { return estado(a, s1, s2, NULL); }
int Pririro_FI_RetornoImpressoraMFD(int *a, int *s1, int *s2, int *s3) { return estado(a, s1, s2, s3); }
int Pririro_FI_VerificaEstadoImpressoraMFD(int *a, int *s1, int *s2, int *s3) { return estado(a, s1, s2, s3); }
int Pririro_FI_DataHoraImpressora(char *d, char *h) { put(d, hoje("%d%m%y")); put(h, hoje("%H%M%S")); return 1; }
int Pririro_FI_DataHoraReducao(char *d, char *h) { put(d, ultima("%d%m%y")); put(h, ultima("%H%M%S")); return 1; }
int Pririro_FI_DataMovimentoUltimaReducaoMFD(char *d) { put(d, ultima("%d%m%y")); return 1; }
int Pririro_FI_DataHoraUltimoDocumentoMFD(char *s) { put(s, hoje("%d%m%y%H%M%S")); return 1; }
int Pririro_FI_NumeroCupom(char *s) { put(s, numero("%06d", coo)); return 1; }
/* a non-fiscal document (X reading, withdrawal, supply, non-fiscal receipt) takes the COO and the GNF */
static int gnf;
int Pririro_FI_NumeroOperacoesNaoFiscais(char *s) { put(s, numero("%06d", gnf)); return 1; }
static int documento(void) { coo++; guarda(); return 1; }
static int nao_fiscal(void) { gnf++; return documento(); }
/* The receipt: while open, ST1 bit 1 (2) is set and the fiscal flags are 33 (open, may be
 * cancelled), 0 once it is closed or cancelled. Each step is written, as it was told, to
 * bemafi32.log in the working folder, with the receipt's total in cents once it is closed. */
static long total, pago;
static void anota(const char *formato, ...)
{
    va_list v;
    FILE *f = fopen("bemafi32.log", "a");
    if (!f) return;
    va_start(v, formato);
    vfprintf(f, formato, v);
    va_end(v);
    fputc('\n', f);
    fclose(f);
}
static long centavos(const char *v)
{
    char t[32], *c;
    snprintf(t, sizeof t, "%s", v ? v : "0");
    for (c = t; *c; c++) if (*c == ',') *c = '.';
    return (long)(atof(t) * 100 + 0.5);
}
/* The day's totals in cents: gross sale, F, I, N, discounts, surcharges, cancellations, and each
 * rate (its four digits, as VendeItem names it) and payment form in the order first met. */
static long gt, bruta, fixos[3], descontos, acrescimos, cancelados, cancelados_cupons;
static char aliquotas[16][5], formas[20][17] = {"Dinheiro"};
static long por_aliquota[16], por_forma[20], forma_cupom[20];
static int n_aliquotas, n_formas = 1;
static void guarda(void)
{
    FILE *f = fopen("bemafi32.gt", "w");
    if (f) { fprintf(f, "%ld %d %d %d %d\n", gt, crz, coo, ccf, gnf); fclose(f); }
}
__attribute__((constructor)) static void carrega(void)
{
    FILE *f = fopen("bemafi32.gt", "r");
    if (f) { if (fscanf(f, "%ld %d %d %d %d", &gt, &crz, &coo, &ccf, &gnf) != 5) gt = 0; fclose(f); }
}
/* a payment form's place, named in the table when new (cash, form 1, is there from the start) */
static int forma_indice(const char *forma)
{
    int i;
    for (i = 0; i < n_formas && strncasecmp(formas[i], forma, 16); i++) ;
    if (i == n_formas && n_formas < 20) snprintf(formas[n_formas++], 17, "%.16s", forma);
    return i;
}
/* the open receipt's items: where each is totalled (0-2 F, I, N; 3 on a rate) and its net value */
static int item_lugar[500], n_itens;
static long item_valor[500];
static long *lugar(int l) { return l < 3 ? &fixos[l] : &por_aliquota[l - 3]; }
static int onde(const char *aliquota)
{
    int i;
    if (*aliquota == 'F' || *aliquota == 'I' || *aliquota == 'N') return *aliquota == 'F' ? 0 : *aliquota == 'I' ? 1 : 2;
    for (i = 0; i < n_aliquotas; i++) if (!strncmp(aliquotas[i], aliquota, 4)) return 3 + i;
    if (n_aliquotas == 16) return 0;
    snprintf(aliquotas[n_aliquotas], 5, "%.4s", aliquota);
    return 3 + n_aliquotas++;
}
int Pririro_FI_AbreCupom(void) { ccf++; aberto = 1; total = pago = 0; n_itens = 0; memset(forma_cupom, 0, sizeof forma_cupom); anota("AbreCupom"); return documento(); }
int Pririro_FI_FlagsFiscais(int *flags) { if (flags) *flags = aberto ? 33 : 0; return 1; }
int Pririro_FI_VendeItem(const char *codigo, const char *descricao, const char *aliquota, const char *tipo,
                         const char *quantidade, int casas, const char *unitario, const char *tipo_desconto, const char *desconto)
{
    long bruto = (long)(centavos(quantidade) / 100.0 * centavos(unitario) + 0.5);
    if (!aberto) return -1;
    total += bruto - centavos(desconto);
    gt += bruto; bruta += bruto; descontos += centavos(desconto); guarda();
    if (n_itens < 500) {
        item_lugar[n_itens] = onde(aliquota); item_valor[n_itens] = bruto - centavos(desconto);
        *lugar(item_lugar[n_itens]) += item_valor[n_itens]; n_itens++;
    }
    anota("VendeItem %s %s %s %s x %s desconto %s", codigo, descricao, aliquota, quantidade, unitario, desconto);
    return aberto ? 1 : -1;
}
/* a discount or surcharge on the subtotal, spread over the items in proportion to their value */
int Pririro_FI_IniciaFechamentoCupom(const char *ad, const char *tipo, const char *valor)
{
    long v = centavos(valor), sinal = *ad == 'D' ? -1 : 1, resto = v, parte;
    int i;
    if (!aberto) return -1;
    for (i = 0; i < n_itens && v; i++) {
        parte = i == n_itens - 1 ? resto : (total ? v * item_valor[i] / total : 0);
        resto -= parte; item_valor[i] += sinal * parte; *lugar(item_lugar[i]) += sinal * parte;
    }
    total += sinal * v;
    if (sinal < 0) descontos += v; else { acrescimos += v; gt += v; guarda(); }
    anota("IniciaFechamentoCupom %s %s", ad, valor);
    return 1;
}
int Pririro_FI_EfetuaFormaPagamento(const char *forma, const char *valor)
{
    int i;
    if (!aberto) return -1;
    i = forma_indice(forma);
    if (i < 20) { por_forma[i] += centavos(valor); forma_cupom[i] += centavos(valor); }
    pago += centavos(valor);
    anota("EfetuaFormaPagamento %s %s", forma, valor);
    return 1;
}
int Pririro_FI_TerminaFechamentoCupom(const char *mensagem)
{
    if (!aberto || pago < total) return -1;
    aberto = 0;
    anota("TerminaFechamentoCupom %s (total %ld, troco %ld)", mensagem, total, pago - total);
    return 1;
}
/* the open receipt, or the last one closed: its items' values go to the cancellations */
int Pririro_FI_CancelaCupom(void)
{
    int i;
    for (i = 0; i < n_itens; i++) { *lugar(item_lugar[i]) -= item_valor[i]; cancelados += item_valor[i]; }
    if (n_itens) { cancelados_cupons++; if (!aberto) documento(); }
    n_itens = 0; aberto = 0;
    anota("CancelaCupom");
    return 1;
}
int Pririro_FI_LeituraX(void) { return nao_fiscal(); }
int Pririro_FI_Sangria(void) { return nao_fiscal(); }
int Pririro_FI_Suprimento(void) { return nao_fiscal(); }
int Pririro_FI_RecebimentoNaoFiscal(void) { return nao_fiscal(); }
/* a management report opens with its first line unless it was opened before */
int Pririro_FI_AbreRelatorioGerencialMFD(void) { if (!relatorio) documento(); relatorio = 1; return 1; }
int Pririro_FI_RelatorioGerencial(void) { return Pririro_FI_AbreRelatorioGerencialMFD(); }
int Pririro_FI_FechaRelatorioGerencial(void) { relatorio = 0; return 1; }
int Pririro_FI_AbreCupomMFD(void) { return Pririro_FI_AbreCupom(); }
int Pririro_FI_ContadorCupomFiscalMFD(char *s) { put(s, numero("%06d", ccf)); return 1; }
int Pririro_FI_NumeroReducoes(char *s) { put(s, numero("%04d", crz)); return 1; }
static char reducao[1279];
static int dados_reducao(char *s);
/* The reduction records the day (dados_reducao) and empties its totals. */
int Pririro_FI_ReducaoZ(char *d, char *h)
{
    crz++; documento(); ultima_z = time(NULL);
    dados_reducao(NULL);
    bruta = fixos[0] = fixos[1] = fixos[2] = descontos = acrescimos = cancelados = cancelados_cupons = 0;
    memset(por_aliquota, 0, sizeof por_aliquota); memset(por_forma, 0, sizeof por_forma);
    return 1;
}
static const char *longo(const char *formato, long n) { static char s[32]; snprintf(s, sizeof s, formato, n); return s; }
int Pririro_FI_GrandeTotal(char *s) { put(s, longo("%018ld", gt)); return 1; }
int Pririro_FI_VendaBruta(char *s) { put(s, longo("%018ld", bruta)); return 1; }
int Pririro_FI_SubTotal(char *s) { put(s, longo("%014ld", aberto ? total : 0)); return 1; }
/* one record of 58 characters per form: its name in 16, the day's total and the last receipt's
 * in 20 digits each, 0 (no TEF) and a comma; the forms in the order they were first paid */
int Pririro_FI_VerificaFormasPagamento(char *s)
{
    char t[20 * 58 + 1] = "";
    int i;
    for (i = 0; i < n_formas; i++)
        snprintf(t + strlen(t), 59, "%-16.16s%020ld%020ld0,", formas[i], por_forma[i], forma_cupom[i]);
    put(s, t);
    return 1;
}
/* The last reduction as a comma list: field 0 mode, 1 CRZ, 2 COO, 3 CRO (CV0909) */
int Pririro_FI_DadosUltimaReducaoCV0909(char *s)
{
    char t[64];
    snprintf(t, sizeof t, "00,%04d,%06d,0001,", crz, coo);
    put(s, t);
    return 1;
}
/* The last reduction as a comma list, recorded by Pririro_FI_ReducaoZ (before the first one, the
 * counters with no totals): field 1 CRO, 2 CRZ, 3 the COO of the reduction, 4 CCF, 5 the
 * receipts cancelled, 6 the grand total, 7 the gross sale, 8 to 10 F, I and N, 11 the discounts,
 * 12 the surcharges, 13 the cancellations, 14 to 29 the rates in the order first sold, each its
 * four digits and its total (0 where none), 36 the movement date ddMMyy; totals in cents. */
static int dados_reducao(char *s)
{
    char t[1279];
    int i;
    if (!s || !*reducao) {
        snprintf(t, sizeof t, "00,0001,%04d,%06d,%06d,%04ld,%018ld,%014ld,%014ld,%014ld,%014ld,%014ld,%014ld,%014ld",
                 crz, coo, ccf, s ? 0 : cancelados_cupons, gt, s ? 0 : bruta, s ? 0 : fixos[0], s ? 0 : fixos[1], s ? 0 : fixos[2],
                 s ? 0 : descontos, s ? 0 : acrescimos, s ? 0 : cancelados);
        for (i = 0; i < 16; i++)
            if (i < n_aliquotas && s == NULL) snprintf(t + strlen(t), 24, ",%s%014ld", aliquotas[i], por_aliquota[i]);
            else strcat(t, ",0");
        for (i = 30; i < 36; i++) strcat(t, ",0");
        strcat(t, ","); strcat(t, ultima("%d%m%y")); strcat(t, ",");
        if (!s) { snprintf(reducao, sizeof reducao, "%s", t); return 1; }
        put(s, t);
        return 1;
    }
    put(s, reducao);
    return 1;
}
int Pririro_FI_DadosUltimaReducaoMFD(char *s) { return dados_reducao(s); }
/* The fiscal memory's download: the file named (a name without folder in the working folder, a
 * Windows path's \ taken as /), empty, as the stand-in keeps no fiscal memory. */
int Pririro_FI_DownloadMF(const char *arquivo)
{
    char nome[1024], *c;
    FILE *f;
    snprintf(nome, sizeof nome, "%s", arquivo);
    for (c = nome; *c; c++) if (*c == '\\') *c = '/';
    if (!(f = fopen(nome, "w"))) return 0;
    fclose(f);
    return 1;
}
int Pririro_FI_DadosUltimaReducao(char *s) { return dados_reducao(s); }

/* The programming calls reach the printer: this driver drives the same printer as 001 (model 1),
 * so it sends each command in the frame 001's ComunicacaoFiscal builds (STX, length, protocol 0x1C,
 * command and parameters as 001's Inicializacao writes them, checksum) to the port that
 * PririroFiscal.xml in the working folder names, once the input is flushed, and reads the reply up
 * to its closing ETX: 1 when the printer acknowledged it, 0 (communication error) when it did not
 * answer in 5 s, -5 when the port does not open. Without that file no printer is named and the
 * call answers 1, as above. */
static int envia(const char *comando)
{
    char xml[2048] = "", *porta, *fim;
    unsigned char quadro[512], c = 0, ack = 0;
    size_t n = strlen(comando), i;
    unsigned soma = 0x1C;
    struct termios t;
    int fd;
    FILE *f = fopen("PririroFiscal.xml", "r");
    if (!f) return 1;
    xml[fread(xml, 1, sizeof xml - 1, f)] = 0;
    fclose(f);
    if (!(porta = strstr(xml, "<Porta>")) || !(fim = strstr(porta, "</Porta>"))) return 1;
    porta += 7; *fim = 0;
    if ((fd = open(porta, O_RDWR | O_NOCTTY)) < 0) return -5;
    tcgetattr(fd, &t); cfmakeraw(&t); t.c_cc[VMIN] = 0; t.c_cc[VTIME] = 50; tcsetattr(fd, TCSANOW, &t);
    tcflush(fd, TCIFLUSH); /* what an earlier reply left unread */
    quadro[0] = 0x02; quadro[1] = (n + 3) & 0xFF; quadro[2] = (n + 3) >> 8; quadro[3] = 0x1C;
    for (i = 0; i < n; i++) soma += (quadro[4 + i] = (unsigned char)comando[i]);
    quadro[4 + n] = soma & 0xFF; quadro[5 + n] = (soma >> 8) & 0xFF;
    if (write(fd, quadro, n + 6) == (ssize_t)(n + 6) && read(fd, &ack, 1) == 1)
        while (c != 0x03 && read(fd, &c, 1) == 1) ;
    close(fd);
    return ack == 0x06 ? 1 : 0;
}
static int programa(const char *formato, const char *a, const char *b)
{ char comando[256]; snprintf(comando, sizeof comando, formato, a, b); return envia(comando); }
/* rate: 0x07, four digits and 0 (ICMS) or 1 (ISS) */
int Pririro_FI_ProgramaAliquota(const char *aliquota, int iss) { return programa("\x07%s%s", aliquota, iss ? "1" : "0"); }
/* payment form: 0x47 ('G'), the name in 16 and 1 when it takes TEF */
int Pririro_FI_ProgramaFormaPagamentoMFD(const char *forma, const char *tef) { forma_indice(forma); return programa("G%-16.16s%.1s", forma, tef); }
/* management report: 0x52 ('R'), the index in two digits and the name in 17 */
int Pririro_FI_NomeiaRelatorioGerencialMFD(const char *indice, const char *nome)
{ char i[8]; snprintf(i, sizeof i, "%02d", atoi(indice)); return programa("R%s%-17.17s", i, nome); }
/* non-fiscal totalizer: 0x28 ('('), the index in two digits and the name in 19 */
int Pririro_FI_NomeiaTotalizadorNaoSujeitoIcms(int indice, const char *nome)
{ char i[8]; snprintf(i, sizeof i, "%02d", indice); return programa("(%s%-19.19s", i, nome); }

/* CONVECF.DLL (ECF_*, Sweda): 1 is success */
R(1, ECF_AbrePortaSerial)
R(1, ECF_FechaPortaSerial)
R(1, ECF_VerificaImpressoraLigada)
R(1, ECF_FlagsFiscais)
R(1, ECF_VerificaEstadoImpressoraMFD)
R(1, ECF_RetornoImpressoraMFD)
R(1, ECF_ProgramaFormasPagamento)
R(1, ECF_ProgramaAliquota)
R(1, ECF_NumeroSerieMFD)
R(1, ECF_VerificaTotalizadoresNaoFiscais)
R(1, ECF_NomeiaTotalizadorNaoSujeitoIcms)
R(1, ECF_GrandeTotal)
R(1, ECF_DataHoraUltimoDocumentoMFD)
R(1, ECF_DataHoraReducao)
R(1, ECF_DataMovimentoUltimaReducaoMFD)
R(1, ECF_InicioFimCOOsMFD)
R(1, ECF_DadosUltimaReducao)
R(1, ECF_DataHoraImpressora)
R(1, ECF_AbreCupomMFD)
R(1, ECF_AcrescimoDescontoItemMFD)
R(1, ECF_CancelaItemGenerico)
R(1, ECF_CancelaCupom)
R(1, ECF_AbreRelatorioGerencial)
R(1, ECF_FechaRelatorioGerencial)
R(1, ECF_CNPJMFD)
R(1, ECF_InscricaoEstadualMFD)
R(1, ECF_ClicheProprietario)
R(1, ECF_SubTotal)
R(1, ECF_NumeroCupom)
R(1, ECF_VerificaFormasPagamentoMFD)
R(1, ECF_AcionaGaveta)
R(1, ECF_ContadorCupomFiscalMFD)
R(1, ECF_NumeroReducoes)
R(1, ECF_ReducaoZ)
R(1, ECF_LeituraX)
R(1, ECF_Sangria)
R(1, ECF_Suprimento)
R(1, ECF_RecebimentoNaoFiscal)
R(1, ECF_VerificaZPendente)
R(1, ECF_AbreComprovanteNaoFiscalVinculadoMFD)
R(1, ECF_UsaComprovanteNaoFiscalVinculado)
R(1, ECF_FechaComprovanteNaoFiscalVinculado)
R(1, ECF_RelatorioGerencial)
R(1, ECF_UsaRelatorioGerencialMFDTEF)
R(1, ECF_StatusRelatorioGerencial)
R(1, ECF_MarcaModeloTipoImpressoraMFD)
R(1, ECF_DadosReducaoMFD)
R(1, ECF_Registry_AplMensagem1)
R(1, ECF_LeituraMemoriaFiscalSerialDataMFD)
R(1, ECF_LeituraMemoriaFiscalSerialReducaoMFD)
R(1, ECF_LeituraMemoriaFiscalDataMFD)
R(1, ECF_LeituraMemoriaFiscalReducaoMFD)
R(1, ECF_DownloadMF)
R(1, ECF_DownloadMFD)
R(1, ECF_FormatoDadosMFD)
R(1, ECF_ReproduzirMemoriaFiscalMFD)
R(1, ECF_ProgramaRelatoriosGerenciais)
R(1, ECF_CodigoBarrasEAN13MFD)
R(1, ECF_ConfiguraCodigoBarrasMFD)
R(1, ECF_RetornaCOO)
R(1, ECF_ImprimeConfiguracoesImpressora)
R(1, ECF_ProgramaHorarioVerao)
R(1, ECF_VerificaHorarioVerao)
R(1, ECF_CancelaAcrescimoDescontoItemMFD)
R(1, ECF_CancelaRecebimentoNaoFiscalMFD)
R(1, ECF_ProgramaTruncamento)
R(1, ECF_ProgramaArredondamento)
R(1, ECF_DadosUltimaReducaoMFD)
R(1, ECF_DataHoraGravacaoUsuarioSWBasicoMFAdicional)
R(1, ECF_VerificaEstadoGaveta)

/* DarumaFrameWork.dll: 1 is success */
R(1, iCFAbrir_ECF_Daruma)
R(1, iCFAbrirPadrao_ECF_Daruma)
R(1, iCFLancarAcrescimoItem_ECF_Daruma)
R(1, iCFLancarDescontoItem_ECF_Daruma)
R(1, iCFCancelarItem_ECF_Daruma)
R(1, iCFCancelarDescontoItem_ECF_Daruma)
R(1, iCFCancelarAcrescimoItem_ECF_Daruma)
R(1, iCFCancelar_ECF_Daruma)
R(1, rCFSubTotal_ECF_Daruma)
R(1, rCFVerificarStatus_ECF_Daruma)
R(1, rRGVerificarStatus_ECF_Daruma)
R(1, rGerarEspelhoMFD_ECF_Daruma)
R(1, rGerarRelatorio_ECF_Daruma)
R(1, iImprimirCodigoBarras_ECF_Daruma)
R(1, iRGAbrir_ECF_Daruma)
R(1, iRGImprimirTexto_ECF_Daruma)
R(1, iRGFechar_ECF_Daruma)
R(1, iCCDAbrir_ECF_Daruma)
R(1, iCCDImprimirTexto_ECF_Daruma)
R(1, iCCDFechar_ECF_Daruma)
R(1, iMFLerSerial_ECF_Daruma)
R(1, iMFLer_ECF_Daruma)
R(1, iCNFAbrirPadrao_ECF_Daruma)
R(1, iCNFReceberSemDesc_ECF_Daruma)
R(1, iCNFTotalizarComprovantePadrao_ECF_Daruma)
R(1, iCNFEfetuarPagamento_ECF_Daruma)
R(1, iCNFEncerrarPadrao_ECF_Daruma)
R(1, iCNFCancelar_ECF_Daruma)
R(1, iLeituraX_ECF_Daruma)
R(1, iSangria_ECF_Daruma)
R(1, iSuprimento_ECF_Daruma)
R(1, iReducaoZ_ECF_Daruma)
R(1, confCadastrarPadrao_ECF_Daruma)
R(1, confCadastrar_ECF_Daruma)
R(1, iRelatorioConfiguracao_ECF_Daruma)
R(1, rLerCNF_ECF_Daruma)
R(1, rLerRG_ECF_Daruma)
R(1, regAlterarValor_Daruma)
R(1, rLerDecimais_ECF_Daruma)
R(1, rDataHoraImpressora_ECF_Daruma)
R(1, rVerificarImpressoraLigada_ECF_Daruma)
R(1, rVerificarReducaoZ_ECF_Daruma)
R(1, rRetornarInformacao_ECF_Daruma)
R(1, rRetornarDadosReducaoZ_ECF_Daruma)
R(1, eRetornarAvisoErroUltimoCMD_ECF_Daruma)
R(1, rStatusImpressora_DUAL_DarumaFramework)
R(1, eAcionarGuilhotina_ECF_Daruma)
R(1, eAbrirGaveta_ECF_Daruma)
R(1, eInterpretarRetorno_ECF_Daruma)

/* Daruma32.dll: 1 is success */
R(1, Daruma_FI_RetornoImpressora)
R(1, Daruma_FI_RetornaErroExtendido)

/* Elgin.dll: 1 is success */
R(1, Elgin_ProgramaAliquota)
R(1, Elgin_ProgramaFormaPagamentoMFD)
R(1, Elgin_NomeiaRelatorioGerencialMFD)
R(1, Elgin_NomeiaTotalizadorNaoSujeitoIcms)
R(1, Elgin_VerificaEstadoImpressoraMFD)
R(1, Elgin_LeituraX)
R(1, Elgin_ReducaoZ)
R(1, Elgin_AbreComprovanteNaoFiscalVinculadoMFD)
R(1, Elgin_AbreCupom)
R(1, Elgin_AbreCupomMFD)
R(1, Elgin_AbrePortaSerial)
R(1, Elgin_AbreRelatorioGerencial)
R(1, Elgin_AcionaGaveta)
R(1, Elgin_AcrescimoDescontoItemMFD)
R(1, Elgin_CGC_IE)
R(1, Elgin_CancelaAcrescimoDescontoItemMFD)
R(1, Elgin_CancelaCupom)
R(1, Elgin_CancelaItemGenerico)
R(1, Elgin_CancelaRecebimentoNaoFiscalMFD)
R(1, Elgin_ClicheProprietario)
R(1, Elgin_ContadorCupomFiscalMFD)
R(1, Elgin_DadosUltimaReducao)
R(1, Elgin_DadosUltimaReducaoMFD)
R(1, Elgin_DataHoraImpressora)
R(1, Elgin_DataHoraReducao)
R(1, Elgin_DataHoraSoftwareBasico)
R(1, Elgin_DataHoraUltimoDocumentoMFD)
R(1, Elgin_DataMovimentoUltimaReducaoMFD)
R(1, Elgin_DownloadMFD)
R(1, Elgin_FechaComprovanteNaoFiscalVinculado)
R(1, Elgin_FechaPortaSerial)
R(1, Elgin_FechaRelatorioGerencial)
R(1, Elgin_FlagsFiscais)
R(1, Elgin_FormatoDadosMFD)
R(1, Elgin_GeraRFDBinario)
R(1, Elgin_GrandeTotal)
R(1, Elgin_HabilitaDesabilitaRetornoEstendidoMFD)
R(1, Elgin_ImprimeConfiguracoesImpressora)
R(1, Elgin_LeBalanca)
R(1, Elgin_LeituraMemoriaFiscalData)
R(1, Elgin_LeituraMemoriaFiscalReducao)
R(1, Elgin_LeituraMemoriaFiscalSerialData)
R(1, Elgin_LeituraMemoriaFiscalSerialReducao)
R(1, Elgin_MarcaModeloTipoImpressoraMFD)
R(1, Elgin_NumeroCupom)
R(1, Elgin_NumeroSerie)
R(1, Elgin_ProgramaArredondamento)
R(1, Elgin_ProgramaHorarioVerao)
R(1, Elgin_ProgramaIdAplicativoMFD)
R(1, Elgin_ProgramaTruncamento)
R(1, Elgin_RecebimentoNaoFiscal)
R(1, Elgin_RelatorioGerencial)
R(1, Elgin_RetornoImpressora)
R(1, Elgin_Sangria)
R(1, Elgin_StatusEstendidoMFD)
R(1, Elgin_SubTotal)
R(1, Elgin_Suprimento)
R(1, Elgin_UsaComprovanteNaoFiscalVinculado)
R(1, Elgin_VerificaFormasPagamento)
R(1, Elgin_VerificaImpressoraLigada)
R(1, Elgin_VerificaTotalizadoresNaoFiscais)
R(1, Elgin_VerificaZPendente)
R(1, Elgin_VersaoFirmware)

/* InterfaceEpson.dll: 0 is success */
R(0, EPSON_Config_Aliquota)
R(0, EPSON_Config_Forma_Pagamento)
R(0, EPSON_Config_Relatorio_Gerencial)
R(0, EPSON_Config_Totalizador_NaoFiscal)
R(0, EPSON_Obter_Estado_Cupom)
R(0, EPSON_RelatorioFiscal_LeituraX)
R(0, EPSON_RelatorioFiscal_RZ)
R(0, EPSON_Config_Horario_Verao)
R(0, EPSON_Config_Mensagem_Aplicacao_Auto)
R(0, EPSON_Fiscal_Abrir_Cupom)
R(0, EPSON_Fiscal_Cancelar_Cupom)
R(0, EPSON_Fiscal_Cancelar_Desconto_Acrescimo_Item)
R(0, EPSON_Fiscal_Cancelar_Item)
R(0, EPSON_Fiscal_Desconto_Acrescimo_Item)
R(0, EPSON_Fiscal_Obter_SubTotal)
R(0, EPSON_Impressora_Abrir_Gaveta)
R(0, EPSON_Impressora_Cortar_Papel)
R(0, EPSON_NaoFiscal_Abrir_CCD)
R(0, EPSON_NaoFiscal_Abrir_Comprovante)
R(0, EPSON_NaoFiscal_Abrir_Relatorio_Gerencial)
R(0, EPSON_NaoFiscal_Cancelar_Comprovante)
R(0, EPSON_NaoFiscal_Fechar_CCD)
R(0, EPSON_NaoFiscal_Fechar_Comprovante)
R(0, EPSON_NaoFiscal_Fechar_Relatorio_Gerencial)
R(0, EPSON_NaoFiscal_Fundo_Troco)
R(0, EPSON_NaoFiscal_Imprimir_Codigo_Barras)
R(0, EPSON_NaoFiscal_Imprimir_Linha)
R(0, EPSON_NaoFiscal_Imprimir_LinhaEX)
R(0, EPSON_NaoFiscal_Pagamento)
R(0, EPSON_NaoFiscal_Sangria)
R(0, EPSON_NaoFiscal_Vender_Item)
R(0, EPSON_Obter_Cliche_Usuario)
R(0, EPSON_Obter_Contadores)
R(0, EPSON_Obter_Dados_Impressora)
R(0, EPSON_Obter_Dados_Jornada)
R(0, EPSON_Obter_Dados_MF_MFD)
R(0, EPSON_Obter_Dados_Ultima_RZ)
R(0, EPSON_Obter_Dados_Usuario)
R(0, EPSON_Obter_Data_Hora_Jornada)
R(0, EPSON_Obter_Estado_Horario_Verao)
R(0, EPSON_Obter_GT)
R(0, EPSON_Obter_Hora_Relogio)
R(0, EPSON_Obter_Informacao_Ultimo_Documento)
R(0, EPSON_Obter_Tabela_NaoFiscais)
R(0, EPSON_Obter_Tabela_Pagamentos)
R(0, EPSON_Obter_Tabela_Relatorios_Gerenciais)
R(0, EPSON_Obter_Total_Acrescimos)
R(0, EPSON_Obter_Total_Bruto)
R(0, EPSON_Obter_Total_Cancelado)
R(0, EPSON_Obter_Total_Descontos)
R(0, EPSON_Obter_Versao_SWBasico)
R(0, EPSON_RelatorioFiscal_Abrir_Dia)
R(0, EPSON_RelatorioFiscal_Leitura_MF)
R(0, EPSON_Serial_Abrir_Porta)
R(0, EPSON_Serial_Fechar_Porta)

/* DLLG2.dll (Urano/FiscNet): 0 is "no error"; the error name is "OK" and a reply is an empty quoted value */
R(0, DLLG2_IniciaDriver)
R(0, DLLG2_ObtemCodErro)
S("OK", DLLG2_ObtemNomeErro)
S("", DLLG2_ObtemCircunstancia)
S("\"\"", DLLG2_ObtemRetornos)
R(0, DLLG2_DefineTimeout)
R(0, DLLG2_ExecutaComando)
R(0, DLLG2_EncerraDriver)
R(0, DLLG2_SetaArquivoLog)
R(0, DLLG2_LimpaParams)
R(0, DLLG2_AdicionaParam)

/* Leitura.dll (Urano memory reader): 0 */
R(0, DLLReadLeMemorias)

/* ATO17.dll (Urano file converter): 0 */
R(0, DLLATO17GeraArquivo)

/* BEMAMFD2.DLL (Pririro MFD file generator): 1 is success */
R(1, BemaGeraRegistrosTipoE)

/* mp2032.dll (Pririro non-fiscal printer): 1 is success */
R(1, ComandoTX)
R(1, ConfiguraModeloImpressora)
R(1, ConfiguraTaxaSerial)
R(1, IniciaPorta)

/* Ghdl32 (cash drawer driver): Long results; the state query answers 1, closed */
long GavetaConfigura(void) { return 1; }
long DriverGaveta(int porta, int funcao) { return 1; }

/* PcScale.dll (scales): Boolean results are true; the weight read is 0, nothing on the scale */
R(1, ConfiguraBalanca)
R(1, InicializaLeitura)
R(1, FinalizaLeitura)
R(1, ObtemParametrosBalanca)
double ObtemInformacao(void) { return 0; }
void ExibeMsgErro(void) { }
void ObtemNomeBalanca(void) { }

/* CliSitef32I.dll (card payments through a SiTef server): no server and no pin pad here, so the
 * configuration succeeds (0), the pin pad is absent (0) and every transaction ends at once with
 * an error (negative), no payment being made; nothing is pending. */
R(0, ConfiguraIntSiTefInterativoEx)
R(0, VerificaPresencaPinPad)
R(0, EscreveMensagemPermanentePinPad)
R(-1, IniciaFuncaoSiTefInterativo)
R(-1, ContinuaFuncaoSiTefInterativo)
R(0, ObtemQuantidadeTransacoesPendentes)
void FinalizaTransacaoSiTefInterativo(void) { }

/* dllsat.dll (SAT CF-e fiscal device): each function answers as a device in operation does, with
 * the text "session|code|message|..." that nMivorio.SATCFe splits at "|". There is no device:
 * nothing is signed or sent to SEFAZ. A sale is numbered as the device numbers it (nCFe, kept in
 * dllsat.ncfe in the working folder), given its access key (a device of SP, serial 900000001) and
 * totalled from its items; it comes back as the data sent with the device's identification added
 * (ide: cUF, cNF, mod, nserieSAT, nCFe, dEmi, hEmi, cDV), in Base64 where the signed CF-e would
 * stand, with the key, total and buyer's CPF/CNPJ (the QR code's signature is empty). A cancellation comes
 * back as the data sent, with the key it cancels. The last replies are kept for ConsultarNumeroSessao.
 * A reply is the library's own text, kept for the next 100 calls; the caller copies it at once. */
#define SAT_KEPT 100
static struct { int sessao; char *texto; } sat_kept[SAT_KEPT];
static int sat_next;

static char *sat_reply(int sessao, const char *fields)
{
    size_t n = strlen(fields) + 16;
    char *t = malloc(n);
    snprintf(t, n, "%d|%s", sessao, fields);
    free(sat_kept[sat_next].texto);
    sat_kept[sat_next].sessao = sessao;
    sat_kept[sat_next].texto = t;
    sat_next = (sat_next + 1) % SAT_KEPT;
    return t;
}

static char *sat_base64(const char *s)
{
    static const char a[] = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/";
    size_t n = s ? strlen(s) : 0, i, j = 0;
    char *o = malloc(4 * ((n + 2) / 3) + 1);
    for (i = 0; i < n; i += 3) {
        unsigned v = (unsigned char)s[i] << 16 | (i + 1 < n ? (unsigned char)s[i + 1] << 8 : 0) | (i + 2 < n ? (unsigned char)s[i + 2] : 0);
        o[j++] = a[v >> 18 & 63];
        o[j++] = a[v >> 12 & 63];
        o[j++] = i + 1 < n ? a[v >> 6 & 63] : '=';
        o[j++] = i + 2 < n ? a[v & 63] : '=';
    }
    o[j] = 0;
    return o;
}

/* code|warning|message|SEFAZ code|SEFAZ message|CF-e in Base64|yyyyMMddHHmmss|key|total|CPF/CNPJ|QR code */
static char *sat_document(int sessao, const char *codigo, const char *mensagem, const char *dados, const char *chave)
{
    char quando[16], *b64 = sat_base64(dados), *campos, *r;
    time_t t = time(NULL);
    size_t n = strlen(b64) + strlen(mensagem) + strlen(chave) + 64;
    strftime(quando, sizeof quando, "%Y%m%d%H%M%S", localtime(&t));
    campos = malloc(n);
    snprintf(campos, n, "%s|0000|%s|||%s|%s|%s|||", codigo, mensagem, b64, quando, chave);
    r = sat_reply(sessao, campos);
    free(campos);
    free(b64);
    return r;
}

char *AtivarSAT(int s) { return sat_reply(s, "04000|Ativado corretamente|||"); }
char *ComunicarCertificadoICPBRASIL(int s) { return sat_reply(s, "05000|Certificado transmitido com sucesso|||"); }
/* The text of the first <tag>...</tag> at or after p (empty when there is none). */
static void sat_tag(const char *p, const char *tag, char *out, size_t n)
{
    char a[32], b[32];
    const char *i, *f;
    snprintf(a, sizeof a, "<%s>", tag);
    snprintf(b, sizeof b, "</%s>", tag);
    out[0] = 0;
    if (!p || !(i = strstr(p, a)) || !(f = strstr(i, b))) return;
    i += strlen(a);
    snprintf(out, n, "%.*s", (int)(f - i < (long)n - 1 ? f - i : (long)n - 1), i);
}

/* A sale: each item's quantity times unit price (to cents), less its discount, plus its other
 * charges, then the subtotal's discount and surcharge; numbered, keyed and returned with its ide. */
char *EnviarDadosVenda(int s, const char *ativacao, const char *dados)
{
    char v[64], cnpj[32], doc[32], chave[64], quando[16], total[32], *ide, *campos, *b64, *r;
    const char *d = dados, *p;
    double soma = 0;
    long ncfe = 1, cnf, peso = 2, dv = 0;
    int i;
    time_t t = time(NULL);
    FILE *f = fopen("dllsat.ncfe", "r");
    if (f) { if (fscanf(f, "%ld", &ncfe) == 1) ncfe++; fclose(f); }
    if ((f = fopen("dllsat.ncfe", "w"))) { fprintf(f, "%ld\n", ncfe); fclose(f); }
    while (d && (d = strstr(d, "<det "))) {
        double q, u, desc, outro;
        sat_tag(d, "qCom", v, sizeof v); q = atof(v);
        sat_tag(d, "vUnCom", v, sizeof v); u = atof(v);
        p = strstr(d, "</prod>");
        sat_tag(d, "vDesc", v, sizeof v); desc = (p && strstr(d, "<vDesc>") && strstr(d, "<vDesc>") < p) ? atof(v) : 0;
        sat_tag(d, "vOutro", v, sizeof v); outro = (p && strstr(d, "<vOutro>") && strstr(d, "<vOutro>") < p) ? atof(v) : 0;
        soma += (long)(q * u * 100 + 0.5) / 100.0 - desc + outro;
        d += 5;
    }
    sat_tag(dados ? strstr(dados, "<total") : NULL, "vDescSubtot", v, sizeof v); soma -= atof(v);
    sat_tag(dados ? strstr(dados, "<total") : NULL, "vAcresSubtot", v, sizeof v); soma += atof(v);
    snprintf(total, sizeof total, "%.2f", soma);
    sat_tag(dados ? strstr(dados, "<emit>") : NULL, "CNPJ", cnpj, sizeof cnpj);
    sat_tag(dados ? strstr(dados, "<dest>") : NULL, "CPF", doc, sizeof doc);
    if (!doc[0]) sat_tag(dados ? strstr(dados, "<dest>") : NULL, "CNPJ", doc, sizeof doc);
    cnf = (long)(t % 1000000);
    strftime(quando, sizeof quando, "%y%m", localtime(&t));
    snprintf(chave, sizeof chave, "35%s%014lld59900000001%06ld%06ld", quando, atoll(cnpj), ncfe % 1000000, cnf);
    for (i = (int)strlen(chave) - 1; i >= 0; i--) { dv += (chave[i] - '0') * peso; peso = peso == 9 ? 2 : peso + 1; }
    dv = dv % 11 < 2 ? 0 : 11 - dv % 11;
    snprintf(chave + 43, 2, "%ld", dv);
    strftime(quando, sizeof quando, "%Y%m%d%H%M%S", localtime(&t));
    /* the CF-e as the device completes it: its ide gets the device's fields */
    ide = malloc(strlen(dados ? dados : "") + 256);
    p = dados ? strstr(dados, "<ide>") : NULL;
    if (p) sprintf(ide, "%.*s<ide><cUF>35</cUF><cNF>%06ld</cNF><mod>59</mod><nserieSAT>900000001</nserieSAT><nCFe>%06ld</nCFe><dEmi>%.8s</dEmi><hEmi>%s</hEmi><cDV>%ld</cDV>%s",
                   (int)(p - dados), dados, cnf, ncfe % 1000000, quando, quando + 8, dv, p + 5);
    else strcpy(ide, dados ? dados : "");
    b64 = sat_base64(ide);
    campos = malloc(strlen(b64) + 512);
    sprintf(campos, "06000|0000|Emitido com sucesso|||%s|%s|CFe%s|%s|%s|", b64, quando, chave, total, doc);
    r = sat_reply(s, campos);
    free(campos);
    free(b64);
    free(ide);
    return r;
}
char *CancelarUltimaVenda(int s, const char *ativacao, const char *chave, const char *dados) { return sat_document(s, "07000", "Cupom cancelado com sucesso", dados, chave ? chave : ""); }
char *ConsultarSAT(int s) { return sat_reply(s, "08000|SAT em operação|||"); }
char *TesteFimAFim(int s, const char *ativacao, const char *dados) { return sat_document(s, "09000", "Emitido em modo de teste", dados, ""); }
char *ConsultarStatusOperacional(int s) { return sat_reply(s, "10000|Resposta com sucesso|||"); }
char *ConfigurarInterfaceDeRede(int s) { return sat_reply(s, "12000|Rede configurada com sucesso|||"); }
char *AssociarAssinatura(int s) { return sat_reply(s, "13000|Assinatura do AC registrada|||"); }
char *AtualizarSoftwareSAT(int s) { return sat_reply(s, "14000|Software atualizado com sucesso|||"); }
char *BloquearSAT(int s) { return sat_reply(s, "16000|Equipamento SAT bloqueado com sucesso|||"); }
char *DesbloquearSAT(int s) { return sat_reply(s, "17000|Equipamento SAT desbloqueado com sucesso|||"); }
char *TrocarCodigoDeAtivacao(int s) { return sat_reply(s, "18000|Código de ativação alterado com sucesso|||"); }

/* The reply the device gave to an earlier session, as it was given. */
char *ConsultarNumeroSessao(int s, const char *ativacao, int consultada)
{
    int i;
    for (i = 0; i < SAT_KEPT; i++)
        if (sat_kept[i].texto && sat_kept[i].sessao == consultada)
            return sat_kept[i].texto;
    return sat_reply(s, "11003|Sessão não existe|||");
}

/* user32.dll (Windows' window manager), for the two calls that reach it: no Windows window is
 * found here, and input is not blocked (a copy named user32 beside the exe comes before Mono's own
 * stand-in, libMonoSupportW, which has neither) */
long FindWindowA(const char *classe, const char *titulo) { return 0; }
int BlockInput(int bloquear) { return 1; }

/* sign_bema.dll (the PAF-ECF files' digital signature, EAD): no key or signing library here, so
 * the file is left as written, unsigned, and the call answers 1, done */
R(1, generateEAD)
