#!/usr/bin/env python3
"""Stand-in for the fiscal printer (ECF) on a serial port -- a device stand-in, not a printer.

It opens a pseudo-terminal, links its slave end to PORT (the path the library is given as
its serial port) and answers every command frame the way PririroFiscal's ComunicacaoFiscal
reads a reply:
  frame in : STX, length (2 bytes, LSB first), protocol byte, command, parameters,
             checksum (2 bytes, LSB first) = sum of protocol, command and parameter bytes
  reply    : ACK (0x06), then zero bytes and a closing ETX (0x03).
A fixed-length read takes its data and the status bytes ST1, ST2 (ST3) from the zeros, an
ETX read ends on the ETX with ST1 = ST2 = 0: every command succeeds with a no-error status
and zero data. The few reads below start with the stand-in's own set-up instead (serial
number of an MP-4000 TH FI, tax rates 18,00 % and 7,00 %, payment forms Dinheiro and Cartao).
A frame with a wrong checksum gets NAK (0x15). The stand-in prints nothing and keeps no
fiscal memory; each command received is appended to LOG as
"<command bytes hex> <parameters as latin-1 text>".

usage: ecf_printer.py PORT LOG
"""
import os
import sys
import tty

STX, ETX, ACK, NAK = 0x02, 0x03, 0x06, 0x15
# Longest fixed reply the library reads (1550 data bytes and 4 status bytes), rounded up.
ZEROS = 2048
SETUP = {
    "2300": b"BE0301234567890",                                  # serial number (model 03)
    "1a": bytes([2, 0x18, 0x00, 0x07, 0x00]),                    # tax rates, BCD
    "2331": b"Dinheiro".ljust(16) + b"Cartao".ljust(16),        # payment forms
}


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
        # content[0] is the protocol byte; 0xFF and 0x23 ("#") prefix two-byte commands.
        code = content[1:3] if content[1] in (0x23, 0xFF) and len(content) > 2 else content[1:2]
        params = content[1 + len(code):]
        with open(log, "a", encoding="latin-1") as out:
            out.write("%s %s\n" % (code.hex(), params.decode("latin-1").replace("\n", "\\n")))
        data = SETUP.get(code.hex(), b"")
        os.write(master, bytes([ACK]) + data + bytes(ZEROS - len(data)) + bytes([ETX]))


if __name__ == "__main__":
    main()
