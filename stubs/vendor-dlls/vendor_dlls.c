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
#define _GNU_SOURCE
#include <dlfcn.h>
#include <dirent.h>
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
R(1, Pririro_FI_AcionaGuilhotinaMFD)
R(1, Pririro_FI_ProgramaIdAplicativoMFD)
R(1, Pririro_FI_ImprimeConfiguracoesImpressora)
R(1, Pririro_FI_ConfiguraCodigoBarrasMFD)
R(1, Pririro_FI_CodigoBarrasEAN13MFD)
R(1, Pririro_FI_CancelaCupomCV0909)
R(1, Pririro_FI_ProgramaArredondamento)
R(1, Pririro_FI_ProgramaTruncamento)
R(1, Pririro_FI_VerificaTotalizadoresNaoFiscais)
R(1, Pririro_FI_AcionaGaveta)
R(1, Pririro_FI_FechaPortaSerial)
R(1, Pririro_FI_VerificaImpressoraLigada)
R(1, Pririro_FI_AberturaDoDia)
R(1, Pririro_FI_VerificaTotalizadoresNaoFiscaisMFD)
R(1, Pririro_FI_VerificaRelatorioGerencialMFD)
R(1, Pririro_FI_LeituraMemoriaFiscalDataMFD)
R(1, Pririro_FI_LeituraMemoriaFiscalReducaoMFD)
R(1, Pririro_FI_SubTotalizaCupomMFD)

/* BEMAFI32.DLL answers that the program parses. A VB Declare passes a ByVal String as a buffer
 * the caller filled with blanks (Space(n)); the answer is copied over its start, cut to its length
 * and never NUL-terminated, so that the caller's blanks stay behind it as a device's padding does.
 *
 * Two printers answer through this driver, as config_pdv.xml beside this library names the till's
 * model (the file the program reads beside its exe): model 1 is the printer on the port
 * (stubs/ecf-printer), which PririroFiscal drives for the sale, and to which the calls the program makes of
 * this driver there are passed on (envia and troca, below); any other model (10) is this library's
 * own device, plain: serial PRIRIRO0000000000001. It keeps the receipt it is told to open, sell,
 * pay and close or cancel (below), the grand total and the day's totals of what it sold (per
 * rate, discounts, surcharges, cancellations, per payment form), its reduction counter (CRZ), its
 * COO, which each document it issues takes, its receipt counter (CCF), its non-fiscal counter
 * (GNF), whether a management report is open, the day's first document, daylight time and its
 * last reduction (before the first one, yesterday), which Pririro_FI_ReducaoZ records and moves
 * on to now; a receipt is refused on the day of a reduction (ST3 63, blocked by Z), a payment in
 * a form it was never programmed with (ST3 20, its table holding cash alone at first), and a
 * reduction is pending once a day with documents has passed. All of it outlasts the program, as a
 * printer keeps it: bemafi32.gt in the working folder (as dllsat.ncfe is kept) holds it, read as
 * the library loads and written as it changes. Its detail tape (MFD) is bemafi32.mfd: each
 * document's heading ("--dd/MM/yyyy HH:MM:SS COO:nnnnnnnnn" and its kind) and lines, as
 * stubs/ecf-printer keeps its own; its fiscal memory is bemafi32.mf, one line per reduction. A
 * new device (no bemafi32.gt) starts both afresh. */
static void put(char *b, const char *s)
{
    size_t n, m;
    if (!b) return;
    n = strlen(b); m = strlen(s);
    memcpy(b, s, m < n ? m : n);
}

static int crz = 1, coo = 1, ccf, relatorio, verao, erro;
static time_t ultima_z, movimento;
static void guarda(void);

static const char *quando(time_t t, const char *formato)
{
    static char s[32];
    strftime(s, sizeof s, formato, localtime(&t));
    return s;
}
static const char *hoje(const char *formato) { return quando(time(NULL), formato); }
static const char *ultima(const char *formato) { return quando(ultima_z ? ultima_z : time(NULL) - 86400, formato); }
static const char *numero(const char *formato, int n) { static char s[32]; snprintf(s, sizeof s, formato, n); return s; }
static int mesmo_dia(time_t a, time_t b) { char d[16]; snprintf(d, sizeof d, "%s", quando(a, "%Y%m%d")); return a && b && !strcmp(d, quando(b, "%Y%m%d")); }
static const char *reais(long c) { static char s[32]; snprintf(s, sizeof s, "%s%ld,%02ld", c < 0 ? "-" : "", labs(c) / 100, labs(c) % 100); return s; }

#define SERIE "PRIRIRO0000000000001"
#define ZEROS18 "000000000000000000"

/* A file beside this library (which stands beside the exe). */
static const char *ao_lado(const char *arquivo)
{
    static char nome[2048];
    Dl_info i;
    char *m;
    if (!dladdr((void *)ao_lado, &i) || !i.dli_fname || !(m = strrchr(i.dli_fname, '/'))) return arquivo;
    snprintf(nome, sizeof nome, "%.*s/%s", (int)(m - i.dli_fname), i.dli_fname, arquivo);
    return nome;
}
/* The till's model, as config_pdv.xml beside this library names it: 1 for the printer on the port. */
static int na_porta(void)
{
    char xml[4096], *m;
    size_t n;
    FILE *f;
    if (!(f = fopen(ao_lado("config_pdv.xml"), "r"))) return 0;
    n = fread(xml, 1, sizeof xml - 1, f); xml[n] = 0;
    fclose(f);
    return (m = strstr(xml, "<modelo>")) && atoi(m + 8) == 1;
}

/* The printer on the port: each command goes in the frame PririroFiscal's ComunicacaoFiscal builds (STX,
 * length, protocol 0x1C, command and parameters as PririroFiscal writes them, checksum) to the port that
 * PririroFiscal.xml in the working folder names, once the input is flushed; the reply's data (its
 * first `fixos` bytes whatever they are, then up to the closing ETX) is kept in resposta (NUL
 * after it). 1 when the printer acknowledged it, 0 (communication error) when it did not answer
 * in 5 s, -5 when the port does not open. Without that file no printer is named and the call
 * answers 1 with no data. */
static unsigned char *resposta;
static size_t tamanho;
static int troca(const char *comando, size_t fixos)
{
    char xml[2048] = "", *porta, *fim;
    unsigned char quadro[512], c = 0, ack = 0;
    size_t n = strlen(comando), i, cabe = 4096;
    unsigned soma = 0x1C;
    struct termios t;
    int fd;
    FILE *f = fopen("PririroFiscal.xml", "r");
    free(resposta); resposta = calloc(cabe, 1); tamanho = 0;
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
        while (read(fd, &c, 1) == 1 && (tamanho < fixos || c != 0x03)) {
            if (tamanho + 1 == cabe) resposta = realloc(resposta, cabe *= 2);
            resposta[tamanho++] = c;
        }
    resposta[tamanho] = 0;
    close(fd);
    return ack == 0x06 ? 1 : 0;
}
static int envia(const char *comando) { return troca(comando, 0); }
/* BCD bytes as their digits */
static const char *digitos(const unsigned char *b, int n)
{ static char s[64]; int i; for (i = 0; i < n && i < 31; i++) snprintf(s + 2 * i, 3, "%02x", b[i]); s[2 * i] = 0; return s; }

int Pririro_FI_NumeroSerieMFD(char *s) { put(s, SERIE); return 1; }
/* model 1: the printer's serial read (command 35/40), whose first four characters name its model */
int Pririro_FI_ModeloImpressora(char *s)
{
    if (!na_porta()) { put(s, "PRIRIRO MP-4000 TH FI"); return 1; }
    if (troca("#(", 20) != 1) return 0;
    put(s, strncmp((char *)resposta, "BE03", 4) ? (char *)resposta : "MP-4000 TH FI");
    return 1;
}
int Pririro_FI_MarcaModeloTipoImpressoraMFD(char *marca, char *modelo, char *tipo)
{ put(marca, "PRIRIRO"); Pririro_FI_ModeloImpressora(modelo); if (!na_porta()) put(modelo, "MP-4000 TH FI"); put(tipo, "ECF-IF"); return 1; }
int Pririro_FI_VersaoFirmwareCV0909(char *s) { put(s, "010000"); return 1; }
/* dataUsuario and dataSWBasico: ddMMyyyyHHmmss; MFAdicional: blank, none */
int Pririro_FI_DataHoraGravacaoUsuarioSWBasicoMFAdicional(char *usuario, char *sb, char *mf)
{ put(usuario, "01012020000000"); put(sb, "01012020000000"); put(mf, " "); return 1; }
/* ACK 6; ST1 bit 1 (2) while a receipt is open (below), ST3 the error of the last command refused
 * (then -27, the status differs from 6,0,0), which the status read reports once */
static int aberto;
static int estado(int *ack, int *st1, int *st2, int *st3)
{ if (ack) *ack = 6; if (st1) *st1 = aberto ? 2 : 0; if (st2) *st2 = 0; if (st3) *st3 = erro; return erro ? -27 : 1; }
int Pririro_FI_RetornoImpressora(int *a, int *s1, int *s2) { int r = estado(a, s1, s2, NULL); erro = 0; return r; }
int Pririro_FI_RetornoImpressoraMFD(int *a, int *s1, int *s2, int *s3) { int r = estado(a, s1, s2, s3); erro = 0; return r; }
int Pririro_FI_VerificaEstadoImpressoraMFD(int *a, int *s1, int *s2, int *s3) { return estado(a, s1, s2, s3); }
int Pririro_FI_DataHoraImpressora(char *d, char *h) { put(d, hoje("%d%m%y")); put(h, hoje("%H%M%S")); return 1; }
int Pririro_FI_DataHoraReducao(char *d, char *h) { put(d, ultima("%d%m%y")); put(h, ultima("%H%M%S")); return 1; }
/* model 1: the movement date of the printer's last reduction (35/27, 3 BCD) */
int Pririro_FI_DataMovimentoUltimaReducaoMFD(char *d)
{
    if (!na_porta()) { put(d, ultima("%d%m%y")); return 1; }
    if (troca("#\x1b", 3) != 1) return 0;
    put(d, digitos(resposta, 3));
    return 1;
}
int Pririro_FI_DataHoraUltimoDocumentoMFD(char *s) { put(s, hoje("%d%m%y%H%M%S")); return 1; }
/* "1" once a day with documents has passed without its reduction; model 1: the printer's last
 * document (35/64) was issued on an earlier day and is not its last reduction (35/26) */
int Pririro_FI_VerificaZPendente(char *s)
{
    char documento[16], z[16];
    if (!na_porta()) { put(s, movimento && !mesmo_dia(movimento, time(NULL)) ? "1" : "0"); return 1; }
    if (troca("#@", 6) != 1) return 0;
    snprintf(documento, sizeof documento, "%s", digitos(resposta, 6));
    if (troca("#\x1a", 6) != 1) return 0;
    snprintf(z, sizeof z, "%s", digitos(resposta, 6));
    put(s, strcmp(documento, "000000000000") && strcmp(documento, z) && strncmp(documento, hoje("%d%m%y"), 6) ? "1" : "0");
    return 1;
}
int Pririro_FI_NumeroCupom(char *s) { put(s, numero("%06d", coo)); return 1; }
/* daylight time, on or off (model 1: command 18) */
int Pririro_FI_ProgramaHorarioVerao(void) { if (na_porta()) return envia("\x12"); verao = !verao; guarda(); return 1; }
/* The detail tape of model 10: a document's heading, then its lines. */
static void fita(const char *formato, ...)
{
    va_list v;
    FILE *f = fopen("bemafi32.mfd", "a");
    if (!f) return;
    fputs("  ", f);
    va_start(v, formato);
    vfprintf(f, formato, v);
    va_end(v);
    fputc('\n', f);
    fclose(f);
}
/* a non-fiscal document (X reading, withdrawal, supply, non-fiscal receipt) takes the COO and the GNF */
static int gnf;
int Pririro_FI_NumeroOperacoesNaoFiscais(char *s) { put(s, numero("%06d", gnf)); return 1; }
static int documento(const char *tipo)
{
    FILE *f = fopen("bemafi32.mfd", "a");
    coo++;
    if (f) { fprintf(f, "%sCOO:%09d %s\n", hoje("--%d/%m/%Y %H:%M:%S "), coo, tipo); fclose(f); }
    if (!movimento) movimento = time(NULL);
    guarda();
    return 1;
}
static int nao_fiscal(const char *tipo) { gnf++; return documento(tipo); }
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
/* The day's totals in cents: gross sale (the items and surcharges, as the grand total grows), F, I,
 * N, discounts, surcharges, cancellations, and each rate (its four digits, as VendeItem names it)
 * and payment form in the order first met. */
static long gt, bruta, fixos[3], descontos, acrescimos, cancelados, cancelados_cupons;
static char aliquotas[16][5], formas[20][17] = {"Dinheiro"};
static long por_aliquota[16], por_forma[20], forma_cupom[20];
static int n_aliquotas, n_formas = 1;
static char reducao[1279];
static void guarda(void)
{
    int i;
    FILE *f = fopen("bemafi32.gt", "w");
    if (!f) return;
    fprintf(f, "%ld %d %d %d %d %ld %ld %ld %ld %ld %ld %ld %ld %ld %ld %d\n", gt, crz, coo, ccf, gnf, bruta, fixos[0], fixos[1], fixos[2],
            descontos, acrescimos, cancelados, cancelados_cupons, (long)ultima_z, (long)movimento, verao);
    for (i = 0; i < n_aliquotas; i++) fprintf(f, "A %s %ld\n", aliquotas[i], por_aliquota[i]);
    for (i = 0; i < n_formas; i++) fprintf(f, "F %ld %s\n", por_forma[i], formas[i]);
    fprintf(f, "R %s\n", reducao);
    fclose(f);
}
__attribute__((constructor)) static void carrega(void)
{
    char linha[1400];
    long z = 0, m = 0;
    FILE *f = fopen("bemafi32.gt", "r");
    if (!f) { remove("bemafi32.mfd"); remove("bemafi32.mf"); return; }
    if (fgets(linha, sizeof linha, f) && sscanf(linha, "%ld %d %d %d %d %ld %ld %ld %ld %ld %ld %ld %ld %ld %ld %d", &gt, &crz, &coo, &ccf, &gnf, &bruta,
                                                &fixos[0], &fixos[1], &fixos[2], &descontos, &acrescimos, &cancelados, &cancelados_cupons, &z, &m, &verao) < 5) gt = 0;
    ultima_z = z; movimento = m; n_formas = 0;
    while (fgets(linha, sizeof linha, f)) {
        linha[strcspn(linha, "\n")] = 0;
        if (linha[0] == 'A' && n_aliquotas < 16) sscanf(linha + 2, "%4s %ld", aliquotas[n_aliquotas], &por_aliquota[n_aliquotas]), n_aliquotas++;
        else if (linha[0] == 'F' && n_formas < 20) { char *nome = strchr(linha + 2, ' '); por_forma[n_formas] = atol(linha + 2); snprintf(formas[n_formas++], 17, "%s", nome ? nome + 1 : ""); }
        else if (linha[0] == 'R') snprintf(reducao, sizeof reducao, "%s", linha + 2);
    }
    if (!n_formas) n_formas = 1;
    fclose(f);
}
/* a payment form's place, named in the table when new and programmed (cash, form 1, is there from
 * the start); n_formas when it is not in the table */
static int forma_indice(const char *forma, int programa)
{
    int i;
    for (i = 0; i < n_formas && strncasecmp(formas[i], forma, 16); i++) ;
    if (i == n_formas && programa && n_formas < 20) snprintf(formas[n_formas++], 17, "%.16s", forma);
    return i;
}
/* the open receipt's items: where each is totalled (0-2 F, I, N; 3 on a rate) and its net value */
static int item_lugar[500], n_itens;
static long item_valor[500], item_ajuste[500][2];   /* [0] the item's discount, [1] its surcharge */
static char item_cancelado[500];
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
int Pririro_FI_AbreCupom(void)
{
    if (mesmo_dia(ultima_z, time(NULL))) { erro = 63; anota("AbreCupom recusado: bloqueio por RZ"); return -27; }
    ccf++; aberto = 1; total = pago = 0; n_itens = 0; memset(forma_cupom, 0, sizeof forma_cupom); memset(item_ajuste, 0, sizeof item_ajuste); memset(item_cancelado, 0, sizeof item_cancelado); anota("AbreCupom");
    return documento(numero("CUPOM FISCAL CCF:%06d", ccf));
}
/* model 1: the printer's flags (35/17): 1 receipt open, 4 daylight time, 8 reduction made today, 32 may be cancelled */
int Pririro_FI_FlagsFiscais(int *flags)
{
    if (!na_porta()) { if (flags) *flags = (aberto ? 33 : 0) | (verao ? 4 : 0) | (mesmo_dia(ultima_z, time(NULL)) ? 8 : 0); return 1; }
    if (troca("#\x11", 1) != 1) return 0;
    if (flags) *flags = resposta[0];
    return 1;
}
int Pririro_FI_VendeItem(const char *codigo, const char *descricao, const char *aliquota, const char *tipo,
                         const char *quantidade, int casas, const char *unitario, const char *tipo_desconto, const char *desconto)
{
    long bruto = (long)(centavos(quantidade) / 100.0 * centavos(unitario) + 0.5);
    if (!aberto) return -1;
    total += bruto - centavos(desconto);
    gt += bruto; bruta += bruto; descontos += centavos(desconto);
    if (n_itens < 500) {
        item_lugar[n_itens] = onde(aliquota); item_valor[n_itens] = bruto - centavos(desconto);
        *lugar(item_lugar[n_itens]) += item_valor[n_itens]; n_itens++;
    }
    guarda();
    fita("%03d %s %s %s %s x %s = %s desconto %s", n_itens, codigo, descricao, aliquota, quantidade, unitario, reais(bruto), desconto);
    anota("VendeItem %s %s %s %s x %s desconto %s", codigo, descricao, aliquota, quantidade, unitario, desconto);
    return aberto ? 1 : -1;
}
/* An item's discount ("D") or surcharge ("A") given, or taken back (valor < 0, as if never given):
 * its value, the receipt's total and the day's totals. */
static int ajusta(const char *item, const char *ad, long valor)
{
    int i = atoi(item ? item : "") - 1, a = ad && *ad == 'A';
    long sinal = a ? 1 : -1;
    if (!aberto || i < 0 || i >= n_itens) { erro = aberto ? 18 : 8; return -27; }
    item_ajuste[i][a] += valor; item_valor[i] += sinal * valor; *lugar(item_lugar[i]) += sinal * valor; total += sinal * valor;
    if (a) { acrescimos += valor; gt += valor; bruta += valor; } else descontos += valor;
    guarda();
    fita("%s%s ITEM %03d %s", valor < 0 ? "CANCELAMENTO DE " : "", a ? "ACRESCIMO" : "DESCONTO", i + 1, reais(labs(valor)));
    anota("%sAcrescimoDescontoItemMFD %s %s %ld", valor < 0 ? "Cancela" : "", ad, item, labs(valor));
    return 1;
}
/* by value ("$") or by a percentage ("%") of the item's value */
int Pririro_FI_AcrescimoDescontoItemMFD(const char *item, const char *ad, const char *tipo, const char *valor)
{
    int i = atoi(item ? item : "") - 1;
    long v = centavos(valor);
    if (tipo && *tipo == '%' && i >= 0 && i < n_itens) v = (item_valor[i] * v + 5000) / 10000;
    return ajusta(item, ad, v);
}
int Pririro_FI_CancelaAcrescimoDescontoItemMFD(const char *ad, const char *item)
{
    int i = atoi(item ? item : "") - 1;
    return ajusta(item, ad, i >= 0 && i < n_itens ? -item_ajuste[i][ad && *ad == 'A'] : 0);
}
/* an item of the open receipt cancelled: its value goes from the receipt's and its rate's totals to the cancellations */
int Pririro_FI_CancelaItemGenerico(const char *item)
{
    int i = atoi(item ? item : "") - 1;
    if (!aberto || i < 0 || i >= n_itens || item_cancelado[i]) { erro = aberto ? 18 : 8; return -27; }
    item_cancelado[i] = 1; total -= item_valor[i]; *lugar(item_lugar[i]) -= item_valor[i]; cancelados += item_valor[i];
    guarda();
    fita("CANCELAMENTO ITEM %03d %s", i + 1, reais(item_valor[i]));
    anota("CancelaItemGenerico %s %ld", item, item_valor[i]);
    item_valor[i] = 0;
    return 1;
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
    if (sinal < 0) descontos += v; else { acrescimos += v; gt += v; bruta += v; }
    guarda();
    if (v) fita("%s SUBTOTAL %s", sinal < 0 ? "DESCONTO" : "ACRESCIMO", valor);
    anota("IniciaFechamentoCupom %s %s", ad, valor);
    return 1;
}
int Pririro_FI_EfetuaFormaPagamento(const char *forma, const char *valor)
{
    int i;
    if (!aberto) return -1;
    /* a form never programmed (ProgramaFormaPagamentoMFD) is refused: ST3 20 */
    if ((i = forma_indice(forma, 0)) == n_formas) { erro = 20; anota("EfetuaFormaPagamento recusado: %s nao programada", forma); return -27; }
    por_forma[i] += centavos(valor); forma_cupom[i] += centavos(valor);
    pago += centavos(valor);
    guarda();
    fita("%s %s", forma, valor);
    anota("EfetuaFormaPagamento %s %s", forma, valor);
    return 1;
}
int Pririro_FI_TerminaFechamentoCupom(const char *mensagem)
{
    char t[32];
    if (!aberto || pago < total) { erro = aberto ? 64 : 8; anota("TerminaFechamentoCupom recusado: %s", aberto ? "forma de pagamento aberta" : "cupom fechado"); return -27; }
    aberto = 0;
    snprintf(t, sizeof t, "%s", reais(total));   /* reais() answers in one buffer */
    fita("TOTAL %s TROCO %s %s", t, reais(pago - total), mensagem);
    anota("TerminaFechamentoCupom %s (total %ld, troco %ld)", mensagem, total, pago - total);
    return 1;
}
/* the open receipt, or the last one closed: its items' values go to the cancellations */
int Pririro_FI_CancelaCupom(void)
{
    int i;
    for (i = 0; i < n_itens; i++) { *lugar(item_lugar[i]) -= item_valor[i]; cancelados += item_valor[i]; }
    if (n_itens) { cancelados_cupons++; if (!aberto) documento("CUPOM FISCAL CANCELADO"); else fita("CUPOM CANCELADO"); }
    n_itens = 0; aberto = 0;
    guarda();
    anota("CancelaCupom");
    return 1;
}
int Pririro_FI_LeituraX(void) { return nao_fiscal("LEITURA X"); }
int Pririro_FI_Sangria(void) { return nao_fiscal("SANGRIA"); }
int Pririro_FI_Suprimento(void) { return nao_fiscal("SUPRIMENTO"); }
int Pririro_FI_RecebimentoNaoFiscal(void) { return nao_fiscal("COMPROVANTE NAO FISCAL"); }
/* the last non-fiscal receipt cancelled (model 1: command 81, a document of the printer) */
int Pririro_FI_CancelaRecebimentoNaoFiscalMFD(const char *cpf, const char *nome, const char *endereco)
{ return na_porta() ? envia("Q") : nao_fiscal("COMPROVANTE NAO FISCAL CANCELADO"); }
/* a management report opens with its first line unless it was opened before */
int Pririro_FI_AbreRelatorioGerencialMFD(void) { if (!relatorio) documento("RELATORIO GERENCIAL"); relatorio = 1; return 1; }
int Pririro_FI_RelatorioGerencial(void) { return Pririro_FI_AbreRelatorioGerencialMFD(); }
int Pririro_FI_FechaRelatorioGerencial(void) { relatorio = 0; return 1; }
int Pririro_FI_AbreCupomMFD(void) { return Pririro_FI_AbreCupom(); }
int Pririro_FI_ContadorCupomFiscalMFD(char *s) { put(s, numero("%06d", ccf)); return 1; }
int Pririro_FI_NumeroReducoes(char *s) { put(s, numero("%04d", crz)); return 1; }
static int dados_reducao(char *s);
/* The reduction records the day (dados_reducao) in the fiscal memory and empties its totals. */
int Pririro_FI_ReducaoZ(char *d, char *h)
{
    char linha[1400];
    int i;
    FILE *f;
    time_t dia = movimento ? movimento : time(NULL);
    crz++; documento("REDUCAO Z"); ultima_z = time(NULL);
    dados_reducao(NULL);
    snprintf(linha, sizeof linha, "CRZ %04d COO %06d MOVIMENTO %s GT %s", crz, coo, quando(dia, "%d/%m/%y"), reais(gt));
    snprintf(linha + strlen(linha), 64, " VENDA BRUTA %s", reais(bruta));
    for (i = 0; i < n_aliquotas; i++) snprintf(linha + strlen(linha), 64, " T%s %s", aliquotas[i], reais(por_aliquota[i]));
    snprintf(linha + strlen(linha), 64, " F %s", reais(fixos[0]));
    snprintf(linha + strlen(linha), 64, " I %s", reais(fixos[1]));
    snprintf(linha + strlen(linha), 64, " N %s", reais(fixos[2]));
    snprintf(linha + strlen(linha), 64, " DESCONTO %s", reais(descontos));
    snprintf(linha + strlen(linha), 64, " ACRESCIMO %s", reais(acrescimos));
    snprintf(linha + strlen(linha), 64, " CANCELAMENTO %s", reais(cancelados));
    fita("%s", linha);
    if ((f = fopen("bemafi32.mf", "a"))) { fprintf(f, "%s\n", linha); fclose(f); }
    bruta = fixos[0] = fixos[1] = fixos[2] = descontos = acrescimos = cancelados = cancelados_cupons = movimento = 0;
    memset(por_aliquota, 0, sizeof por_aliquota); memset(por_forma, 0, sizeof por_forma);
    guarda();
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
/* The files of the Menu Fiscal, written from the detail tape and the fiscal memory of the till's
 * printer (model 1: downloaded from stubs/ecf-printer, command 35/77 and the fiscal memory's
 * reading 8 "R"; else this library's own). A file named without a folder goes beside this
 * library, in the exe's folder; a Windows path's \ is taken as /, and its folders are found
 * whatever their case, as MONO_IOMAP finds them for the program. */
static FILE *abre(const char *arquivo, const char *modo)
{
    char nome[2048], real[2048] = "", *parte, *salvo;
    size_t i;
    snprintf(nome, sizeof nome, "%s", arquivo ? arquivo : "");
    for (i = 0; nome[i]; i++) if (nome[i] == '\\') nome[i] = '/';
    if (!strchr(nome, '/')) snprintf(nome, sizeof nome, "%s", ao_lado(arquivo));
    if (nome[0] == '/') strcpy(real, "/");
    for (parte = strtok_r(nome, "/", &salvo); parte; parte = strtok_r(NULL, "/", &salvo)) {
        char tentativa[2048];
        snprintf(tentativa, sizeof tentativa, "%s%s", real, parte);
        if (access(tentativa, F_OK)) {
            DIR *d = opendir(*real ? real : ".");
            struct dirent *e;
            while (d && (e = readdir(d)))
                if (!strcasecmp(e->d_name, parte)) { snprintf(tentativa, sizeof tentativa, "%s%s", real, e->d_name); break; }
            if (d) closedir(d);
        }
        snprintf(real, sizeof real, "%s%s", tentativa, salvo && *salvo ? "/" : "");
    }
    return fopen(real, modo);
}
static char *le(const char *arquivo)
{
    FILE *f = abre(arquivo, "r");
    char *t;
    long n;
    if (!f) return strdup("");
    fseek(f, 0, SEEK_END); n = ftell(f); rewind(f);
    t = calloc(n + 1, 1);
    n = (long)fread(t, 1, n, f);
    t[n] = 0;
    fclose(f);
    return t;
}
static int escreve(const char *arquivo, const char *texto)
{
    FILE *f = abre(arquivo, "w");
    if (!f) return 0;
    fputs(texto, f);
    fclose(f);
    return 1;
}
/* The detail tape (a copy the caller frees). */
static char *jornal(void)
{
    if (!na_porta()) return le("./bemafi32.mfd");
    return troca("#M", 0) == 1 ? strdup((char *)resposta) : strdup("");
}
/* The fiscal memory, one reduction a line. */
static char *memoria(void)
{
    if (!na_porta()) return le("./bemafi32.mf");
    if (troca("\x08" "000001999999R", 0) != 1 || tamanho < 4) return strdup("");
    return strdup((char *)resposta + 4);
}
/* A date given as ddMMyyyy, ddMMyy or dd/MM/yyyy (a time may follow) as yyyyMMdd; 0 for none. */
static long dia(const char *s)
{
    char d[9];
    int n = 0;
    for (; s && *s && n < 8; s++) if (*s >= '0' && *s <= '9') d[n++] = *s; else if (*s == ' ' && n) break;
    d[n] = 0;
    if (n != 6 && n != 8) return 0;
    return (n == 8 ? atol(d + 4) : 2000 + atol(d + 4)) * 10000 + ((d[2] - '0') * 10 + d[3] - '0') * 100 + (d[0] - '0') * 10 + d[1] - '0';
}
/* The documents of the tape within the range: by date (tipo 1 or D), by COO (2 or C), by reduction
 * (Z: the documents of the days those reductions closed), else all; each with its lines. */
static char *filtra(const char *texto, const char *tipo, const char *inicio, const char *fim)
{
    char *saida = calloc(strlen(texto) + 1, 1), *copia = strdup(texto), *linha, *salvo, *m;
    char *mf = (tipo && *tipo == 'Z') ? memoria() : NULL;
    long de = dia(inicio), ate = dia(fim), coo_de = atol(inicio ? inicio : ""), coo_ate = atol(fim ? fim : ""), d = 0;
    int dentro = 0;
    if (mf) {   /* the reductions' movement dates bound the days */
        de = ate = 0;
        for (linha = strtok_r(mf, "\n", &salvo); linha; linha = strtok_r(NULL, "\n", &salvo))
            if (!strncmp(linha, "CRZ ", 4) && atol(linha + 4) >= coo_de && atol(linha + 4) <= coo_ate && (m = strstr(linha, "MOVIMENTO ")))
            { d = dia(m + 10); if (!de || d < de) de = d; if (d > ate) ate = d; }
        free(mf);
        if (!de) de = ate = 1;
    }
    for (linha = strtok_r(copia, "\n", &salvo); linha; linha = strtok_r(NULL, "\n", &salvo)) {
        if (!strncmp(linha, "--", 2)) {
            long c = (m = strstr(linha, "COO:")) ? atol(m + 4) : 0;
            d = dia(linha + 2);
            if (tipo && (*tipo == '2' || *tipo == 'C')) dentro = c >= coo_de && c <= coo_ate;
            else if (tipo && (*tipo == '1' || *tipo == 'D' || *tipo == 'Z')) dentro = (!de || d >= de) && (!ate || d <= ate);
            else dentro = 1;
        }
        if (dentro) { strcat(saida, linha); strcat(saida, "\n"); }
    }
    free(copia);
    return saida;
}
/* The detail tape's download (the "MFD"), and the mirror the program then makes of it: the tape's text. */
static int download(const char *arquivo, const char *tipo, const char *inicio, const char *fim)
{
    char *t = jornal(), *f = filtra(t, tipo, inicio, fim);
    int r = escreve(arquivo, f);
    free(t); free(f);
    return r;
}
int Pririro_FI_DownloadMFD(const char *arquivo, const char *tipo, const char *inicio, const char *fim, const char *usuario)
{ return download(arquivo, tipo, inicio, fim); }
int Pririro_FI_FormatoDadosMFD(const char *origem, const char *destino, const char *formato, const char *tipo, const char *inicio, const char *fim, const char *usuario)
{ char *t = le(origem); int r = escreve(destino, t); free(t); return r; }
int Pririro_FI_EspelhoMFD(const char *destino, const char *inicio, const char *fim, const char *tipo, const char *usuario, const char *publica, const char *privada)
{ return download(destino, tipo, inicio, fim); }
/* The fiscal memory's file: its reductions (model 1: the printer's reading of them all). */
int Pririro_FI_DownloadMF(const char *arquivo)
{ char *t = memoria(); int r = escreve(arquivo, t); free(t); return r; }
/* The fiscal memory's reading sent to a file (Retorno.TXT beside the exe, which the program
 * reads): the reductions of the dates, or of the reduction numbers, asked for. */
static int leitura(const char *inicio, const char *fim, int por_data)
{
    char *t = memoria(), *saida = calloc(strlen(t) + 256, 1), *linha, *salvo, *m;
    int r;
    sprintf(saida, "LEITURA DA MEMORIA FISCAL\nECF %s\n", na_porta() ? "" : SERIE);
    for (linha = strtok_r(t, "\n", &salvo); linha; linha = strtok_r(NULL, "\n", &salvo))
        if (!strncmp(linha, "CRZ ", 4) && (por_data ? (m = strstr(linha, "MOVIMENTO ")) && dia(m + 10) >= dia(inicio) && dia(m + 10) <= dia(fim)
                                                    : atol(linha + 4) >= atol(inicio) && atol(linha + 4) <= atol(fim)))
        { strcat(saida, linha); strcat(saida, "\n"); }
    r = escreve("Retorno.TXT", saida);
    free(t); free(saida);
    return r;
}
int Pririro_FI_LeituraMemoriaFiscalSerialDataMFD(const char *inicio, const char *fim, const char *flag) { return leitura(inicio, fim, 1); }
int Pririro_FI_LeituraMemoriaFiscalSerialReducaoMFD(const char *inicio, const char *fim, const char *flag) { return leitura(inicio, fim, 0); }
/* The registers of the PAF-ECF's files (Ato COTEPE 17/04, CAT 52), in a plain form of their own:
 * E01 the printer and its user (serial, brand, model, user's name and address, period), then per
 * document of the tape E14 (COO, date yyyyMMdd, time, kind) and per line E15 (COO, the line as
 * printed); for the fiscal memory (geracao 0) E12 per reduction. Not signed. */
static int registros(const char *destino, const char *texto, const char *razao, const char *endereco, const char *inicio, const char *fim, int mf)
{
    char *copia = strdup(texto), *linha, *salvo, *m, serie[32];
    long c = 0;
    FILE *f = abre(destino, "w");
    if (!f) { free(copia); return 0; }
    snprintf(serie, sizeof serie, "%s", SERIE);
    if (na_porta() && troca("#(", 20) == 1) snprintf(serie, sizeof serie, "%s", (char *)resposta);
    fprintf(f, "E01%-20.20s%-20.20s%-20.20s%-40.40s%-120.120s%08ld%08ld\n", serie, "PRIRIRO", "MP-4000 TH FI", razao ? razao : "", endereco ? endereco : "", dia(inicio), dia(fim));
    for (linha = strtok_r(copia, "\n", &salvo); linha; linha = strtok_r(NULL, "\n", &salvo)) {
        if (mf) { if (!strncmp(linha, "CRZ ", 4)) fprintf(f, "E12%s\n", linha); continue; }
        if (!strncmp(linha, "--", 2)) {
            c = (m = strstr(linha, "COO:")) ? atol(m + 4) : 0;
            fprintf(f, "E14%09ld%08ld%.2s%.2s%.2s%s\n", c, dia(linha + 2), linha + 13, linha + 16, linha + 19, m ? m + 13 : "");
        } else fprintf(f, "E15%09ld%s\n", c, linha + 2);
    }
    fclose(f);
    free(copia);
    return 1;
}
int Pririro_FI_ArquivoMFDPath(const char *origem, const char *destino, const char *inicio, const char *fim, const char *tipo, const char *usuario,
                              int geracao, const char *publica, const char *privada, int unico)
{
    char *t = geracao ? jornal() : memoria(), *f = geracao ? filtra(t, tipo, inicio, fim) : strdup(t);
    int r = registros(destino, f, "", "", inicio, fim, !geracao);
    free(t); free(f);
    return r;
}
int Pririro_FI_DadosUltimaReducao(char *s) { return dados_reducao(s); }
static int programa(const char *formato, const char *a, const char *b)
{ char comando[256]; snprintf(comando, sizeof comando, formato, a, b); return envia(comando); }
/* rate: 0x07, four digits and 0 (ICMS) or 1 (ISS) */
int Pririro_FI_ProgramaAliquota(const char *aliquota, int iss) { return programa("\x07%s%s", aliquota, iss ? "1" : "0"); }
/* payment form: 0x47 ('G'), the name in 16 and 1 when it takes TEF */
int Pririro_FI_ProgramaFormaPagamentoMFD(const char *forma, const char *tef) { forma_indice(forma, 1); return programa("G%-16.16s%.1s", forma, tef); }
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

/* BEMAMFD2.DLL (Pririro MFD file generator): the registers of a downloaded detail tape, of the
 * dates asked for (none: all of it), with the user's name and address (above, registros) */
int BemaGeraRegistrosTipoE(const char *mfd, const char *txt, const char *inicio, const char *fim, const char *razao, const char *endereco)
{ char *t = le(mfd), *f = filtra(t, "1", inicio, fim); int r = registros(txt, f, razao, endereco, inicio, fim, 0); free(t); free(f); return r; }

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
 * the text "session|code|message|SEFAZ code|SEFAZ message|..." that nMivorio.SATCFe splits at "|"
 * (a sale's and a cancellation's replies carry the warning code "0000" after the code). Blocked
 * by its user (BloquearSAT, until DesbloquearSAT; kept in dllsat.bloqueado in the working
 * folder), it refuses sales (06006) and says so in its status. There is no device:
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

static int sat_bloqueado(void)
{
    FILE *f = fopen("dllsat.bloqueado", "r");
    if (f) fclose(f);
    return f != NULL;
}
static char *sat_bloqueio(int s, int bloquear)
{
    FILE *f;
    if (!bloquear) { remove("dllsat.bloqueado"); return sat_reply(s, "17000|Equipamento SAT desbloqueado com sucesso||"); }
    if ((f = fopen("dllsat.bloqueado", "w"))) fclose(f);
    return sat_reply(s, "16000|Equipamento SAT bloqueado com sucesso||");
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
char *ComunicarCertificadoICPBRASIL(int s) { return sat_reply(s, "05000|Certificado transmitido com sucesso||"); }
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
    if (sat_bloqueado()) strcpy(campos, "06006|0000|SAT bloqueado pelo contribuinte||");
    r = sat_reply(s, campos);
    free(campos);
    free(b64);
    free(ide);
    return r;
}
char *CancelarUltimaVenda(int s, const char *ativacao, const char *chave, const char *dados) { return sat_document(s, "07000", "Cupom cancelado com sucesso", dados, chave ? chave : ""); }
char *ConsultarSAT(int s) { return sat_reply(s, sat_bloqueado() ? "08000|SAT em operação, bloqueado pelo contribuinte||" : "08000|SAT em operação||"); }
/* code|message|SEFAZ code|SEFAZ message|CF-e in Base64|yyyyMMddHHmmss|document number|key */
char *TesteFimAFim(int s, const char *ativacao, const char *dados)
{
    char quando[16], *b64 = sat_base64(dados), *campos = malloc(strlen(b64) + 64), *r;
    time_t t = time(NULL);
    strftime(quando, sizeof quando, "%Y%m%d%H%M%S", localtime(&t));
    sprintf(campos, "09000|Emitido em modo de teste|||%s|%s|0|", b64, quando);
    r = sat_reply(s, campos);
    free(campos); free(b64);
    return r;
}
/* the device's state: serial, network, memory, clock, versions, and last its operation (0 unblocked, 2 blocked by its user) */
char *ConsultarStatusOperacional(int s)
{
    char campos[256], quando[16];
    time_t t = time(NULL);
    strftime(quando, sizeof quando, "%Y%m%d%H%M%S", localtime(&t));
    snprintf(campos, sizeof campos, "10000|Resposta com sucesso.|||900000001|DHCP|0.0.0.0|00:00:00:00:00:00|0.0.0.0|0.0.0.0|0.0.0.0|0.0.0.0|CONECTADO|ALTO|0 MB|0 MB|%s|01.00.00|0.07||||%s|%s|%s|%s|%d",
             quando, quando, quando, quando, quando, sat_bloqueado() ? 2 : 0);
    return sat_reply(s, campos);
}
char *ConfigurarInterfaceDeRede(int s) { return sat_reply(s, "12000|Rede configurada com sucesso||"); }
char *AssociarAssinatura(int s) { return sat_reply(s, "13000|Assinatura do AC registrada||"); }
char *AtualizarSoftwareSAT(int s) { return sat_reply(s, "14000|Software atualizado com sucesso||"); }
char *BloquearSAT(int s) { return sat_bloqueio(s, 1); }
char *DesbloquearSAT(int s) { return sat_bloqueio(s, 0); }
char *TrocarCodigoDeAtivacao(int s) { return sat_reply(s, "18000|Código de ativação alterado com sucesso||"); }

/* The reply the device gave to an earlier session, as it was given. */
char *ConsultarNumeroSessao(int s, const char *ativacao, int consultada)
{
    int i;
    for (i = 0; i < SAT_KEPT; i++)
        if (sat_kept[i].texto && sat_kept[i].sessao == consultada)
            return sat_kept[i].texto;
    return sat_reply(s, "11003|Sessão não existe||");
}

/* user32.dll (Windows' window manager), for the two calls that reach it: no Windows window is
 * found here, and input is not blocked (a copy named user32 beside the exe comes before Mono's own
 * stand-in, libMonoSupportW, which has neither) */
long FindWindowA(const char *classe, const char *titulo) { return 0; }
int BlockInput(int bloquear) { return 1; }

/* sign_bema.dll (the PAF-ECF files' digital signature, EAD): no key or signing library here, so
 * the file is left as written, unsigned, and the call answers 1, done */
R(1, generateEAD)
