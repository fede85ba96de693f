#!/usr/bin/env python3
"""Stand-in for the stock web service that 016_NordaRioNET's WSInventario.Inventario calls.

Usage: wsinventario.py PORT FILE

An HTTP server on 127.0.0.1:PORT answering the SOAP 1.1 operation getStock (namespace
http://tisanet.com/, at any path) with the quantity that FILE holds for the company, warehouse
and article asked for. FILE has one line per stock: "company,warehouse,article,quantity"; it is
read at each request. An article the file does not hold has stock 0. Any other operation, or a
request that cannot be read, gets a SOAP fault (HTTP 500).
"""
import sys
import xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler, HTTPServer

port, data = int(sys.argv[1]), sys.argv[2]
SOAP = "http://schemas.xmlsoap.org/soap/envelope/"
TNS = "http://tisanet.com/"


def stock(company, warehouse, article):
    with open(data) as f:
        for line in f:
            fields = [x.strip() for x in line.split(",")]
            if len(fields) == 4 and fields[:3] == [company, warehouse, article]:
                return float(fields[3])
    return 0.0


def envelope(body):
    return ('<?xml version="1.0" encoding="utf-8"?><soap:Envelope xmlns:soap="%s"><soap:Body>%s'
            '</soap:Body></soap:Envelope>' % (SOAP, body)).encode("utf-8")


class Handler(BaseHTTPRequestHandler):
    def do_POST(self):
        request = self.rfile.read(int(self.headers.get("Content-Length", 0)))
        try:
            if self.headers.get("SOAPAction", "").strip('"') != TNS + "getStock":
                raise ValueError("Unknown operation " + self.headers.get("SOAPAction", ""))
            call = ET.fromstring(request).find("{%s}Body/{%s}getStock" % (SOAP, TNS))
            args = [call.find("{%s}%s" % (TNS, n)).text.strip() for n in ("Cod_Empresa", "Cod_Almacen", "Cod_Articulo")]
            quantity = stock(*args)
            status, body = 200, '<getStockResponse xmlns="%s"><getStockResult>%r</getStockResult></getStockResponse>' % (TNS, quantity)
        except Exception as e:
            status, body = 500, "<soap:Fault><faultcode>soap:Client</faultcode><faultstring>%s</faultstring></soap:Fault>" % e
        answer = envelope(body)
        self.send_response(status)
        self.send_header("Content-Type", "text/xml; charset=utf-8")
        self.send_header("Content-Length", str(len(answer)))
        self.end_headers()
        self.wfile.write(answer)

    def log_message(self, *args):
        pass


print("ready", flush=True)
HTTPServer(("127.0.0.1", port), Handler).serve_forever()
