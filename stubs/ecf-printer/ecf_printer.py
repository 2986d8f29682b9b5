#!/usr/bin/env python3
"""Stand-in for the fiscal printer (ECF) on a serial port -- a device stand-in, not a printer.

It opens a pseudo-terminal, links its slave end to PORT (the path the library is given as
its serial port) and answers every command frame the way PririroFiscal's ComunicacaoFiscal
reads a reply:
  frame in : STX, length (2 bytes, LSB first), protocol byte, command, parameters,
             checksum (2 bytes, LSB first) = sum of protocol, command and parameter bytes
  reply    : ACK (0x06), the read's data, zero bytes and a closing ETX (0x03).
A fixed-length read takes its data from the front and the status bytes ST1, ST2 (ST3) from the
zeros after it: every command succeeds with a no-error status. A frame with a wrong checksum
gets NAK (0x15).

The stand-in prints nothing. It keeps the state a printer keeps from the commands it receives
(MEMORIA, saved beside LOG as memoria.json): the counters (COO, CCF, GNF, CER, CDC, CRZ), the
grand total, the day's totals per tax rate, exemption, non-incidence, substitution, discounts,
surcharges, cancellations, payments per form, non-fiscal receipts, cash withdrawals and supplies, the programmed
tax rates, payment forms, non-fiscal totalizers and management reports (with the times each was
opened), daylight time and the last Z reduction, after which it refuses a receipt for the rest of
the day; its detail tape (each document's heading "--dd/MM/yyyy HH:MM:SS COO:nnnnnnnnn" and kind,
then its lines) and its fiscal memory (a line per Z reduction). Reads answer from
that state, from its own settings (SETTINGS: serial number of an MP-4000 TH FI, CNPJ, IE) and
from the clock: the fiscal memory's reading (8, "R" or "r") as text, and the detail tape (35/77,
read by the vendor DLL's stand-in for the Menu Fiscal's files) as text.
Commands it does not know change nothing and read zeros. Each command received is appended to
LOG as "<command bytes hex> <parameters as latin-1 text>".

usage: ecf_printer.py PORT LOG
"""
import datetime
import json
import os
import sys
import tty
from decimal import Decimal, ROUND_DOWN

STX, ETX, ACK, NAK = 0x02, 0x03, 0x06, 0x15
# Longest fixed reply the library reads (1925 data bytes and 4 status bytes), rounded up.
ZEROS = 2048
SETTINGS = {
    "serie": "BE030123456789012345",          # 20 characters; "BE03" is read as an MP-4000
    "cnpj": "11.222.333/0001-81",
    "ie": "123.456.789.110",
}
MEMORIA = {
    "cro": 1, "crz": 0, "coo": 0, "ccf": 0, "gnf": 0, "cer": 0, "cdc": 0, "cancelados": 0,
    "gt": 0, "aliquotas": [[1800, 0], [700, 0]],  # [rate in hundredths, 1 for ISS]
    "formas": [["Dinheiro", 0], ["Cartao", 0]],    # [payment form, 1 when it takes TEF]
    "totalizadores": [None] * 30,                   # the non-fiscal totalizers' names
    "relatorios": [["", 0] for _ in range(30)],     # [management report's name, times opened]
    "movimento": None, "ultimo_documento": None, "cupom": None, "ultima_reducao": None,
    "fita": [],        # the detail tape (MFD): each document's heading and lines, as printed
    "reducoes": [],    # the fiscal memory: one line per Z reduction
    "verao": False,    # the clock on daylight time
    "nao_fiscal": None,  # the last non-fiscal receipt's [totalizer, value], which 51 cancels
}
DIA = {  # the day's totals, in cents, emptied by each Z reduction
    "slots": [0] * 16, "I": 0, "N": 0, "F": 0, "SI": 0, "SN": 0, "SF": 0,
    "desconto": [0, 0], "acrescimo": [0, 0], "cancelamento": [0, 0],
    "naofiscais": [0] * 28, "sangria": 0, "suprimento": 0, "formas": [0] * 20,
}


def bcd(value, size):
    """A number or digit string as `size` BCD bytes, zero-padded on the left."""
    return bytes.fromhex(str(value).rjust(size * 2, "0")[-size * 2:])


def reais(centavos):
    return ("-" if centavos < 0 else "") + "%d,%02d" % divmod(abs(centavos), 100)


def agora():
    return datetime.datetime.now()


def data_hora(texto):
    return bcd(texto, 6) if texto else bytes(6)


class Impressora:
    def __init__(self, arquivo):
        self.arquivo = arquivo
        self.m = json.loads(json.dumps(MEMORIA))
        self.m["dia"] = json.loads(json.dumps(DIA))
        if os.path.exists(arquivo):
            with open(arquivo) as entrada:
                self.m.update(json.load(entrada))

    def salvar(self):
        with open(self.arquivo, "w") as saida:
            json.dump(self.m, saida)

    # -- documents -------------------------------------------------------------------------
    def documento(self, contador=None, tipo=""):
        """Every document the printer issues takes the next COO; its counter goes up too. Its
        heading goes on the detail tape: "--dd/MM/yyyy HH:MM:SS COO:nnnnnnnnn" and its kind."""
        m = self.m
        m["coo"] += 1
        if contador:
            m[contador] += 1
        m["ultimo_documento"] = agora().strftime("%d%m%y%H%M%S")
        if m["movimento"] is None:
            m["movimento"] = agora().strftime("%d%m%y")
        m["fita"].append(agora().strftime("--%d/%m/%Y %H:%M:%S ") + "COO:%09d %s" % (m["coo"], tipo))

    def fita(self, texto):
        """A line of the current document on the detail tape."""
        self.m["fita"].append("  " + texto)

    def z_hoje(self):
        """A Z reduction was made today: no sale until tomorrow."""
        ultima = self.m["ultima_reducao"] or {}
        return (ultima.get("data_hora") or "")[:6] == agora().strftime("%d%m%y")

    def leitura_memoria_fiscal(self, texto):
        """Command 8 to be returned ("R" complete, "r" simplified): the reductions of the dates
        (ddMMyy ddMMyy) or of the reduction numbers (6 digits each, never a day 00) asked for."""
        inicio, fim = texto[:6], texto[6:12]
        linhas = ["LEITURA DA MEMORIA FISCAL", "ECF %s CNPJ %s IE %s" % (SETTINGS["serie"], SETTINGS["cnpj"], SETTINGS["ie"])]
        por_numero = inicio[:2] == "00"
        def dia(t):
            return t[4:6] + t[2:4] + t[0:2]
        for r in self.m["reducoes"]:
            if (por_numero and int(inicio) <= r["crz"] <= int(fim)) or (not por_numero and dia(inicio) <= dia(r["movimento"]) <= dia(fim)):
                linhas.append(r["texto"])
        return "\n".join(linhas) + "\n"

    def chave(self, aliquota):
        """Where an item's rate ("01".."16", "FF", "II", "NN", "SF", "SI", "SN") is totalled."""
        if aliquota.isdigit():
            return int(aliquota) - 1 if 0 < int(aliquota) <= 16 else None
        chave = ("S" + aliquota[1:2]) if aliquota[:1] == "S" else aliquota[:1]
        return chave if chave in ("I", "N", "F", "SI", "SN", "SF") else None

    def iss(self, chave):
        if isinstance(chave, int):
            return self.m["aliquotas"][chave][1] if chave < len(self.m["aliquotas"]) else 0
        return 1 if chave and chave.startswith("S") else 0

    def somar(self, chave, valor):
        dia = self.m["dia"]
        if chave is None:
            return
        if isinstance(chave, int):
            dia["slots"][chave] += valor
        else:
            dia[chave] += valor

    def vender(self, comando, p):
        """Commands 09 (unit price with 2 decimals) and 38 (3 decimals): code 13, description
        29, rate 2, quantity 4 (whole) or 7 (3 decimals), unit price 8, then the discount as a
        percentage of 4 digits or a value of 8."""
        cupom = self.m["cupom"]
        if cupom is None or not cupom["aberto"]:
            return
        resto = p[44:].decode("latin-1")
        q, d = {16: (4, 4), 20: (4, 8), 19: (7, 4), 23: (7, 8)}.get(len(resto), (4, len(resto) - 12))
        quantidade = Decimal(resto[:q]) / (1 if q == 4 else 1000)
        preco = Decimal(resto[q:q + 8]) / (100 if comando == "09" else 1000)
        bruto = int((quantidade * preco * 100).quantize(Decimal(1), ROUND_DOWN))
        desconto = int(resto[q + 8:q + 8 + d] or 0)
        if d == 4:
            desconto = int(Decimal(bruto * desconto) / 10000)
        chave = self.chave(p[42:44].decode("latin-1"))
        self.m["gt"] += bruto
        self.somar(chave, bruto - desconto)
        self.m["dia"]["desconto"][self.iss(chave)] += desconto
        cupom["itens"].append([chave, bruto - desconto, True, desconto, 0])
        self.fita("%03d %s %s %s %s x %s = %s%s" % (len(cupom["itens"]), p[:13].decode("latin-1").strip(), p[13:42].decode("latin-1").strip(),
                                                p[42:44].decode("latin-1"), ("%.3f" % quantidade).replace(".", ","), reais(int(preco * 100)), reais(bruto), " DESCONTO " + reais(desconto) if desconto else ""))

    def cancelar_item(self, indice):
        itens = self.m["cupom"]["itens"] if self.m["cupom"] else []
        if 0 <= indice < len(itens) and itens[indice][2]:
            chave, valor = itens[indice][:2]
            itens[indice][2] = False
            self.fita("CANCELAMENTO ITEM %03d %s" % (indice + 1, reais(valor)))
            self.somar(chave, -valor)
            self.m["dia"]["cancelamento"][self.iss(chave)] += valor

    def descontar_item(self, texto):
        """Command 93: "A" (surcharge) or "D" (discount), the item's number (3 digits), then a
        percentage of 4 digits or a value of 8."""
        itens = self.m["cupom"]["itens"] if self.m["cupom"] else []
        indice = int(texto[1:4] or 0) - 1
        if not 0 <= indice < len(itens) or not itens[indice][2]:
            return
        chave, liquido = itens[indice][:2]
        valor = int(texto[4:] or 0)
        if len(texto[4:]) == 4:
            valor = int(Decimal(liquido * valor) / 10000)
        self.ajustar_item(itens[indice], texto[:1], valor)

    def ajustar_item(self, item, tipo, valor):
        """Gives an item a surcharge ("A") or discount ("D") of valor, or takes it back (valor < 0)."""
        item.extend([0, 0][len(item) - 3:])            # an item kept before its amounts were
        sinal = 1 if tipo == "A" else -1
        self.fita("%s%s ITEM %s" % ("CANCELAMENTO DE " if valor < 0 else "", "ACRESCIMO" if tipo == "A" else "DESCONTO", reais(abs(valor))))
        item[1] += sinal * valor
        item[4 if tipo == "A" else 3] += valor
        self.somar(item[0], sinal * valor)
        self.m["dia"]["acrescimo" if sinal > 0 else "desconto"][self.iss(item[0])] += valor
        if sinal > 0:
            self.m["gt"] += valor

    def cancelar_ajuste_item(self, texto):
        """Command 114: "A" (surcharge) or "D" (discount) and the item's number (3 digits): the
        item's surcharge or discount is taken back, as if it had never been given."""
        itens = self.m["cupom"]["itens"] if self.m["cupom"] else []
        indice = int(texto[1:4] or 0) - 1
        if 0 <= indice < len(itens) and itens[indice][2] and len(itens[indice]) > 3:
            self.ajustar_item(itens[indice], texto[:1], -itens[indice][4 if texto[:1] == "A" else 3])

    def subtotal(self):
        cupom = self.m["cupom"]
        if cupom is None or not cupom["aberto"]:
            return 0
        return sum(i[1] for i in cupom["itens"] if i[2]) - cupom["desconto"] + cupom["acrescimo"]

    def fechamento(self, p):
        """Command 20 (32), or 68 (104) of the new convention: discount or surcharge on the
        subtotal, spread over the items' rates."""
        cupom = self.m["cupom"]
        texto = p.decode("latin-1")
        if cupom is None or not texto:
            return
        base = self.subtotal()
        opcao, valores = texto[0], texto[1:]
        if opcao in "Tt":
            largura = len(valores) // 2
            partes = [("a", valores[:largura]), ("d", valores[largura:])]
        else:
            partes = [(opcao.lower(), valores)]
        for tipo, numero in partes:
            valor = int(numero or 0)
            if opcao.isupper():
                valor = int(Decimal(base * valor) / 10000)
            validos = [i for i in cupom["itens"] if i[2] and i[1]]
            total = sum(i[1] for i in validos)
            resto = valor
            for n, (chave, liquido) in enumerate(i[:2] for i in validos):
                parte = resto if n == len(validos) - 1 else valor * liquido // total
                resto -= parte
                sinal = -1 if tipo == "d" else 1
                self.somar(chave, sinal * parte)
                campo = "desconto" if tipo == "d" else "acrescimo"
                self.m["dia"][campo][self.iss(chave)] += parte
            if tipo == "a":
                self.m["gt"] += valor
            cupom["acrescimo" if tipo == "a" else "desconto"] += valor
            self.fita("%s SUBTOTAL %s" % ("ACRESCIMO" if tipo == "a" else "DESCONTO", reais(valor)))

    def reducao_z(self):
        m, dia = self.m, self.m["dia"]
        if m["cupom"] is not None:
            m["cupom"]["aberto"] = False
        self.documento(tipo="REDUCAO Z")
        m["crz"] += 1
        movimento = m["movimento"] or agora().strftime("%d%m%y")
        digitos = ("%04d%04d%06d%06d%06d%06d%06d%04d%04d" % (
            m["cro"], m["crz"], m["coo"], m["gnf"], m["ccf"], m["cer"], 0, 0, m["cancelados"]))
        digitos = digitos.ljust(286, "0") + "%04d00000000" % m["cdc"]
        registro = bytes([0x00]) + bcd(digitos, 149) + bcd(m["gt"], 9)
        registro += b"".join(bcd(v, 7) for v in dia["slots"])
        registro += b"".join(bcd(dia[c], 7) for c in ("I", "N", "F", "SI", "SN", "SF"))
        for campo in ("desconto", "acrescimo", "cancelamento"):
            registro += bcd(dia[campo][0], 7) + bcd(dia[campo][1], 7)
        registro += b"".join(bcd(v, 7) for v in dia["naofiscais"])
        registro += bcd(dia["sangria"], 7) + bcd(dia["suprimento"], 7) + bytes(21)
        registro += self.tabela_aliquotas()[1:] + bcd(movimento, 3)
        m["ultima_reducao"] = {"registro": registro.hex(), "data_hora": agora().strftime("%d%m%y%H%M%S"),
                               "movimento": movimento}
        totais = ["T%02d %s" % (n + 1, reais(v)) for n, v in enumerate(dia["slots"]) if v]
        totais += ["%s %s" % (c, reais(dia[c])) for c in ("F", "I", "N", "SF", "SI", "SN") if dia[c]]
        totais += ["%s %s" % (c.upper(), reais(sum(dia[c]))) for c in ("desconto", "acrescimo", "cancelamento")]
        texto = "CRZ %04d COO %06d MOVIMENTO %s/%s/%s GT %s %s" % (m["crz"], m["coo"], movimento[:2], movimento[2:4], movimento[4:], reais(m["gt"]), " ".join(totais))
        m.setdefault("reducoes", []).append({"crz": m["crz"], "movimento": movimento, "texto": texto})
        self.fita(texto)
        m["movimento"] = None
        m["dia"] = json.loads(json.dumps(DIA))

    def tabela_aliquotas(self):
        aliquotas = self.m["aliquotas"]
        return bytes([len(aliquotas)]) + b"".join(bcd(a, 2) for a, _ in aliquotas).ljust(32, b"\0")

    def flags_iss(self):
        bits = 0
        for n, (_, iss) in enumerate(self.m["aliquotas"]):
            bits |= iss << (15 - n)
        return bits.to_bytes(2, "big")

    # -- one command ------------------------------------------------------------------------
    def executar(self, codigo, p):
        """Changes the state as the command asks and returns the data of its reply."""
        m, dia = self.m, self.m["dia"]
        texto = p.decode("latin-1")
        if codigo == "00" and self.z_hoje():                 # refused: ST2 "not executed", ST3 63 "blocked by Z"
            return bytes([0, 1, 63, 0])
        if codigo == "00":                                   # open the fiscal receipt
            self.documento("ccf", "CUPOM FISCAL CCF:%06d %s" % (m["ccf"] + 1, texto.strip()))
            m["cupom"] = {"aberto": True, "itens": [], "desconto": 0, "acrescimo": 0, "formas": [0] * 20}
        elif codigo in ("09", "38"):
            self.vender(codigo, p)
        elif codigo == "0d":                                 # cancel the last item
            itens = m["cupom"]["itens"] if m["cupom"] else []
            validos = [n for n, i in enumerate(itens) if i[2]]
            if validos:
                self.cancelar_item(validos[-1])
        elif codigo == "1f":                                 # cancel item N
            self.cancelar_item(int(texto[:4] or 0) - 1)
        elif codigo == "5d":
            self.descontar_item(texto)
        elif codigo == "72":
            self.cancelar_ajuste_item(texto)
        elif codigo in ("20", "68"):                        # old and new convention
            self.fechamento(p)
        elif codigo == "48" and m["cupom"]:                  # a payment: the form's index, then its value
            indice = int(texto[:2] or 0) - 1
            if 0 <= indice < 20:
                self.fita("%s %s" % ((m["formas"][indice][0] if indice < len(m["formas"]) else "%02d" % (indice + 1)), reais(int(texto[2:16] or 0))))
                dia.setdefault("formas", [0] * 20)[indice] += int(texto[2:16] or 0)
                m["cupom"].setdefault("formas", [0] * 20)[indice] += int(texto[2:16] or 0)
        elif codigo in ("39", "3e31"):                       # print a cheque, cancel its printing
            m["cheque"] = codigo == "39"
        elif codigo == "22" and m["cupom"]:                  # close the receipt
            self.fita("TOTAL %s %s" % (reais(self.subtotal()), texto.strip()))
            m["cupom"]["aberto"] = False
        elif codigo == "0e" and m["cupom"]:                  # cancel the open or the last receipt
            if not m["cupom"]["aberto"]:
                self.documento(tipo="CUPOM FISCAL CANCELADO")
            else:
                self.fita("CUPOM CANCELADO")
            for n in range(len(m["cupom"]["itens"])):
                self.cancelar_item(n)
            m["cancelados"] += 1
            m["cupom"] = None
        elif codigo in ("4d", "19", "06", "42") or codigo == "53" or (codigo == "14" and not p):
            # non-fiscal receipt, withdrawal/supply, X reading, card slip, management report
            self.documento({"42": "cdc", "53": "cer", "14": "cer"}.get(codigo),
                           {"4d": "COMPROVANTE NAO FISCAL", "06": "LEITURA X", "42": "COMPROVANTE DE CREDITO OU DEBITO",
                            "19": {"SA": "SANGRIA", "SU": "SUPRIMENTO"}.get(texto[:2], "NAO FISCAL")}.get(codigo, "RELATORIO GERENCIAL"))
            self.fita(texto.strip())
            m["gnf"] += 1
            if codigo == "53" and 0 < int(texto[:2] or 0) <= 30:
                m["relatorios"][int(texto[:2]) - 1][1] += 1
            if codigo == "19" and texto[:2] in ("SA", "SU"):
                dia["sangria" if texto[:2] == "SA" else "suprimento"] += int(texto[2:16] or 0)
        elif codigo == "4e":                                 # non-fiscal receipt on totalizer N
            indice = int(texto[:2] or 0) - 1
            if 0 <= indice < 28:
                dia["naofiscais"][indice] += int(texto[2:16] or 0)
                m["nao_fiscal"] = [indice, int(texto[2:16] or 0)]
                self.fita("%s %s" % (m["totalizadores"][indice] or "%02d" % (indice + 1), reais(int(texto[2:16] or 0))))
        elif codigo == "51":                                 # cancel the last non-fiscal receipt
            self.documento(tipo="COMPROVANTE NAO FISCAL CANCELADO")
            m["gnf"] += 1
            if m.get("nao_fiscal"):
                dia["naofiscais"][m["nao_fiscal"][0]] -= m["nao_fiscal"][1]
                m["nao_fiscal"] = None
        elif codigo == "12":                                 # daylight time on, or off
            m["verao"] = not m.get("verao")
        elif codigo == "08" and texto[12:13] in ("R", "r"):  # the fiscal memory's reading, returned
            return bytes(4) + self.leitura_memoria_fiscal(texto).encode("latin-1")
        elif codigo == "05":
            self.reducao_z()
        elif codigo == "07" and len(m["aliquotas"]) < 16:   # program a tax rate
            m["aliquotas"].append([int(texto[:4]), int(texto[4:5] or 0)])
        elif codigo == "28":                                 # name non-fiscal totalizer N
            indice = int(texto[:2] or 0) - 1
            if 0 <= indice < 30:
                m["totalizadores"][indice] = texto[2:21]
        elif codigo == "52" and 0 < int(texto[:2] or 0) <= 30:  # name management report N
            m["relatorios"][int(texto[:2]) - 1][0] = texto[2:19]
        elif codigo == "47":                                 # a payment form's index, programmed if new
            nome, nomes = texto[:16].rstrip(), [f[0] for f in m["formas"]]
            if nome not in nomes:
                if len(nomes) == 20:
                    return bytes([255, 255])
                m["formas"].append([nome, 1 if texto[16:17] == "1" else 0])
                nomes.append(nome)
            self.salvar()
            return b"%02d" % (nomes.index(nome) + 1)
        else:
            return self.ler(codigo)
        self.salvar()
        return b""

    def ler(self, codigo):
        m = self.m
        ultima = m["ultima_reducao"] or {}
        serie = SETTINGS["serie"]
        respostas = {
            "2300": lambda: serie[:15].encode(),
            "2328": lambda: serie.encode(),
            "232a": lambda: SETTINGS["cnpj"].ljust(20).encode(),
            "232b": lambda: SETTINGS["ie"].ljust(20).encode(),
            "2302": lambda: (SETTINGS["cnpj"].ljust(18) + SETTINGS["ie"].ljust(15)).encode(),
            "2317": lambda: data_hora(agora().strftime("%d%m%y%H%M%S")),
            "231a": lambda: data_hora(ultima.get("data_hora")),
            "231b": lambda: bcd(ultima.get("movimento") or 0, 3),
            "2340": lambda: data_hora(m["ultimo_documento"]),
            "2303": lambda: bcd(m["gt"], 9),
            # the day's flags: 0x01 and 0x20 (may be cancelled) while a fiscal receipt is open,
            # 0x04 on daylight time, 0x08 once today's Z reduction is made
            "2311": lambda: bytes([(0x21 if m["cupom"] and m["cupom"]["aberto"] else 0) | (4 if m.get("verao") else 0) | (8 if self.z_hoje() else 0)]),
            # the detail tape (MFD), as its download gives it to the vendor DLL's stand-in
            "234d": lambda: "\n".join(m.get("fita", [])).encode("latin-1") + b"\n",
            "1e": lambda: bcd(m["coo"], 3),
            "2337": lambda: bcd(m["ccf"], 3),
            "2307": lambda: bcd(m["gnf"], 3),
            "2336": lambda: bcd(m["cer"], 3),
            "2309": lambda: bcd(m["crz"], 2),
            "230a": lambda: bcd(m["cro"], 2),
            "2308": lambda: bcd(m["cancelados"], 2),
            "2334": lambda: bcd(m["cdc"], 2),
            "1d": lambda: bcd(self.subtotal(), 7),
            # the day's discounts, cancellations and surcharges, ICMS and ISS together
            "2305": lambda: bcd(sum(m["dia"]["desconto"]), 7),
            "2304": lambda: bcd(sum(m["dia"]["cancelamento"]), 7),
            "231e": lambda: bcd(sum(m["dia"]["acrescimo"]), 7),
            # the cheque mechanism's character: bit 8 alone while a cheque (39) waits to be
            # inserted, which none is here, until its printing is cancelled (3E 31); else ready
            # (bits 4, 32 and 64)
            "3e30": lambda: bytes([0x08 if m.get("cheque") else 0x64]),
            "58": lambda: bytes.fromhex(ultima.get("registro", "")),
            # the day's partial totals (436 bytes, 7 BCD each): the rates, I, N, F and their ISS
            # forms, the ICMS then the ISS discounts, surcharges and cancellations, the 28
            # non-fiscal totals, withdrawals, supplies, the non-fiscal discounts, surcharges and
            # cancellations (none here), then the grand total in 9
            "57": lambda: b"".join(bcd(v, 7) for v in m["dia"]["slots"] + [m["dia"][c] for c in ("I", "N", "F", "SI", "SN", "SF")]
                                   + [m["dia"][c][i] for i in (0, 1) for c in ("desconto", "acrescimo", "cancelamento")]
                                   + m["dia"]["naofiscais"] + [m["dia"]["sangria"], m["dia"]["suprimento"], 0, 0, 0]) + bcd(m["gt"], 9),
            # 30 management reports: the times opened (2 BCD) and the name in 17 (none: zeros)
            "2333": lambda: b"".join(bcd(c, 2) + n.encode("latin-1").ljust(17, b"\0") for n, c in m["relatorios"]),
            "1a": self.tabela_aliquotas,
            "231d": self.flags_iss,
            # 20 names (16 each), the day's total of each form (7 BCD) from byte 320, the last
            # receipt's from byte 460, then the TEF flags (0x55) from byte 600
            # 30 names of 19 (none: zeros), then the day's 30 totals
            "2332": lambda: b"".join((n or "").encode("latin-1").ljust(19, b"\0") for n in m["totalizadores"])
            + b"".join(bcd(v, 7) for v in m["dia"]["naofiscais"]),
            "2331": lambda: b"".join(f.ljust(16).encode() for f, _ in m["formas"]).ljust(320, b"\0")
            + b"".join(bcd(v, 7) for v in m["dia"].get("formas", [0] * 20))
            + b"".join(bcd(v, 7) for v in ((m["cupom"] or {}).get("formas") or [0] * 20))
            + bytes(0x55 if tef else 0 for _, tef in m["formas"]),
        }
        return respostas[codigo]() if codigo in respostas else b""


def read_exact(fd, n):
    data = b""
    while len(data) < n:
        chunk = os.read(fd, n - len(data))
        if not chunk:
            raise EOFError
        data += chunk
    return data


def main():
    port, log = sys.argv[1], sys.argv[2]
    impressora = Impressora(os.path.join(os.path.dirname(os.path.abspath(log)), "memoria.json"))
    master, slave = os.openpty()
    tty.setraw(slave)  # no echo or line editing until the library sets the port up itself
    if os.path.lexists(port):
        os.remove(port)
    os.symlink(os.ttyname(slave), port)
    # The slave end stays open here, so the library may open and close the port freely.
    while True:
        if read_exact(master, 1)[0] != STX:
            continue
        size = int.from_bytes(read_exact(master, 2), "little")
        body = read_exact(master, size)
        content, checksum = body[:-2], int.from_bytes(body[-2:], "little")
        if sum(content) & 0xFFFF != checksum:
            os.write(master, bytes([NAK]))
            continue
        # content[0] is the protocol byte; 0xFF, 0x23 ("#") and 0x3E (">") prefix two-byte commands.
        code = content[1:3] if content[1] in (0x23, 0x3E, 0xFF) and len(content) > 2 else content[1:2]
        params = content[1 + len(code):]
        with open(log, "a", encoding="latin-1") as out:
            out.write("%s %s\n" % (code.hex(), params.decode("latin-1").replace("\n", "\\n")))
        data = impressora.executar(code.hex(), params)
        os.write(master, bytes([ACK]) + data + bytes(ZEROS - len(data)) + bytes([ETX]))


if __name__ == "__main__":
    main()
