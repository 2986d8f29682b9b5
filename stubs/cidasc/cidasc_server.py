#!/usr/bin/env python3
"""Stand-in for the CIDASC and SIGA servers (Santa Catarina's agricultural defence agency) -- an
outside server, not the agency's.

It answers what Mivorio's clients send (Mivorio.Empresarial.Servico.Cidasc.ApiCidasc under /cidasc,
IntegracaoSigaServico under /siga) from what it received, as JSON {"Codigo": ..., "Mensagem": [...]}:
  POST /cidasc/login             {"login", "senha"}: a session token as Codigo (both given), else 400
  POST /<api>/movimentacoes      a pesticide movement (a row of SEL_CIDASC_MOVIMENTACOES_AGROTOXICOS)
  POST /<api>/receituarios       a prescription's item (a row of SEL_CIDASC_RECEITUARIOS)
       the record is kept and its protocol (a counter per kind) comes back as Codigo; a record
       lacking a field the agency needs gets 400 and one message per field
  DELETE /<api>/movimentacoes/P, /<api>/receituarios/P   cancels the record of protocol P, with the
       message the client looks for; an unknown protocol gets 404
Every call but the login needs "Authorization: Bearer T": under /cidasc a token this run's login gave
(else 401, and the client logs in again), under /siga the branch's token (any one given).
The records and counters are kept in DIR/registros.json; each request is appended to
DIR/requisicoes.log as "<method> <path> <body>".

usage: cidasc_server.py PORT DIR
"""
import json
import os
import secrets
import sys
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer

PORTA, PASTA = int(sys.argv[1]), sys.argv[2]
ESTADO = os.path.join(PASTA, "registros.json")
LOG = os.path.join(PASTA, "requisicoes.log")
OBRIGATORIOS = {
    "movimentacoes": ["CodigoAgrotoxico", "TipoOperacao", "Operacao", "NotaFiscal", "DataOperacao", "QuantidadeMovimentada"],
    "receituarios": ["NumeroReceituario", "CreaSC", "ReponsavelTecnico", "DocumentoProdutor", "CodigoMaterial"],
}
CANCELADO = {
    "movimentacoes": "Movimentação de agrotóxico cancelada com sucesso",
    "receituarios": "Registro Excluido Com Sucesso",
}
SESSOES = set()
registros = {"movimentacoes": {}, "receituarios": {}, "contador": {"movimentacoes": 0, "receituarios": 0}}
if os.path.exists(ESTADO):
    with open(ESTADO, encoding="utf-8") as f:
        registros = json.load(f)


class Servidor(BaseHTTPRequestHandler):
    def responder(self, status, codigo=None, mensagens=()):
        corpo = json.dumps({"Codigo": codigo, "Mensagem": list(mensagens)}, ensure_ascii=False).encode("utf-8")
        self.send_response(status)
        self.send_header("Content-Type", "application/json; charset=utf-8")
        self.send_header("Content-Length", str(len(corpo)))
        self.end_headers()
        self.wfile.write(corpo)

    def atender(self):
        texto = self.rfile.read(int(self.headers.get("Content-Length") or 0)).decode("utf-8")
        with open(LOG, "a", encoding="utf-8") as log:
            log.write("%s %s %s\n" % (self.command, self.path, texto))
        partes = self.path.strip("/").split("/")
        api, recurso = partes[0], (partes[1:] or [""])[0]
        if api not in ("cidasc", "siga"):
            return self.responder(404, None, ["Recurso não encontrado."])
        dados = {k.lower(): v for k, v in (json.loads(texto) if texto.strip() else {}).items()}
        if api == "cidasc" and recurso == "login" and self.command == "POST":
            if not dados.get("login") or not dados.get("senha"):
                return self.responder(400, None, ["Login e senha devem ser informados."])
            token = secrets.token_hex(16)
            SESSOES.add(token)
            return self.responder(200, token)
        token = (self.headers.get("Authorization") or "").partition("Bearer ")[2].strip()
        if not token or (api == "cidasc" and token not in SESSOES):
            return self.responder(401, None, ["Usuário não autenticado."])
        if recurso not in OBRIGATORIOS:
            return self.responder(404, None, ["Recurso não encontrado."])
        if self.command == "POST" and len(partes) == 2:
            faltam = [c for c in OBRIGATORIOS[recurso] if dados.get(c.lower()) in (None, "")]
            if faltam:
                return self.responder(400, None, ["O campo %s deve ser informado." % c for c in faltam])
            registros["contador"][recurso] += 1
            protocolo = "%s%06d" % (recurso[0].upper(), registros["contador"][recurso])
            registros[recurso][protocolo] = dict(dados, api=api)
        elif self.command == "DELETE" and len(partes) == 3:
            if registros[recurso].pop(partes[2], None) is None:
                return self.responder(404, None, ["Protocolo %s não encontrado." % partes[2]])
            protocolo = None
        else:
            return self.responder(405, None, ["Operação não permitida."])
        with open(ESTADO, "w", encoding="utf-8") as f:
            json.dump(registros, f, ensure_ascii=False)
        self.responder(200, protocolo, [] if protocolo else [CANCELADO[recurso]])

    do_POST = do_DELETE = do_GET = atender

    def log_message(self, *args):
        pass


ThreadingHTTPServer(("127.0.0.1", PORTA), Servidor).serve_forever()
