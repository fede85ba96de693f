#!/usr/bin/env python3
"""Stand-in for the FACe e-invoice web service that 018_waServicioWebFace sends invoices to.

Usage: face.py PORT FOLDER

An HTTP server on 127.0.0.1:PORT answering the SOAP 1.1 operation enviarFactura (namespace
https://webservice.face.gob.es, document/literal, at any path). The invoice file comes in
base64; when it is a Facturae document carrying an XML signature with its signed XAdES
properties, and that signature verifies (Debian's xmlsec1: every signed reference's digest, the
document's and the signed properties', and the signature value against the certificate that
the document carries; the certificate's own chain of trust is not checked), it is kept as
FOLDER/<registration number>.xml and the answer is code 0 with the number, assigned in sequence (the last one is kept in FOLDER/numero.txt); a line
"<number> <e-mail> <file name>" is added to FOLDER/registro.txt. Otherwise the answer is code
300 and why. Any other operation, or a request that cannot be read, gets a SOAP fault.
"""
import base64
import os
import subprocess
import sys
import tempfile
import xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler, HTTPServer

port, folder = int(sys.argv[1]), sys.argv[2]
SOAP = "http://schemas.xmlsoap.org/soap/envelope/"
NS = "https://webservice.face.gob.es"
DS = "http://www.w3.org/2000/09/xmldsig#"
XADES = "http://uri.etsi.org/01903/v1.3.2#"


def envelope(body):
    return ('<?xml version="1.0" encoding="utf-8"?><soap:Envelope xmlns:soap="%s"><soap:Body>%s'
            '</soap:Body></soap:Envelope>' % (SOAP, body)).encode("utf-8")


def answer(code, text, number=""):
    factura = "<factura><numeroRegistro>%s</numeroRegistro></factura>" % number if number else ""
    return ('<enviarFacturaResponse xmlns="%s"><return><resultado><codigo>%s</codigo><descripcion>%s</descripcion>'
            '</resultado>%s</return></enviarFacturaResponse>' % (NS, code, text, factura))


def why_refused(document):
    try:
        root = ET.fromstring(document)
    except ET.ParseError as e:
        return "El fichero no es XML: %s" % e
    if root.tag.rsplit("}", 1)[-1] != "Facturae":
        return "El fichero no es una factura Facturae"
    signature = root.find("{%s}Signature" % DS)
    if signature is None or not (signature.findtext("{%s}SignatureValue" % DS) or "").strip():
        return "La factura no está firmada"
    if signature.find(".//{%s}SignedProperties" % XADES) is None:
        return "La firma no es XAdES"
    with tempfile.NamedTemporaryFile(suffix=".xml") as f:
        f.write(document)
        f.flush()
        check = subprocess.run(["xmlsec1", "--verify", "--insecure", "--id-attr:Id", XADES + ":SignedProperties", f.name],
                               capture_output=True, text=True)
    if check.returncode != 0:
        errors = [line.rsplit(":", 1)[-1].strip() for line in check.stderr.splitlines() if line.startswith("func=")]
        return "La firma no es válida" + (": " + errors[0] if errors else "")
    return None


def register(document, mail, name):
    counter = os.path.join(folder, "numero.txt")
    number = int(open(counter).read()) + 1 if os.path.exists(counter) else 1
    with open(counter, "w") as f:
        f.write(str(number))
    registration = "REG%010d" % number
    with open(os.path.join(folder, registration + ".xml"), "wb") as f:
        f.write(document)
    with open(os.path.join(folder, "registro.txt"), "a") as f:
        f.write("%s %s %s\n" % (registration, mail, name))
    return registration


class Handler(BaseHTTPRequestHandler):
    def do_POST(self):
        request = self.rfile.read(int(self.headers.get("Content-Length", 0)))
        try:
            if self.headers.get("SOAPAction", "").strip('"') != NS + "#enviarFactura":
                raise ValueError("Operación desconocida " + self.headers.get("SOAPAction", ""))
            call = ET.fromstring(request).find("{%s}Body/{%s}enviarFactura/{%s}request" % (SOAP, NS, NS))
            mail = call.findtext("{%s}correo" % NS) or ""
            document = base64.b64decode(call.findtext("{%s}factura/{%s}factura" % (NS, NS)) or "")
            name = call.findtext("{%s}factura/{%s}nombre" % (NS, NS)) or ""
            refused = why_refused(document)
            body = answer("300", refused) if refused else answer("0", "Factura registrada", register(document, mail, name))
            status = 200
        except Exception as e:
            status, body = 500, "<soap:Fault><faultcode>soap:Client</faultcode><faultstring>%s</faultstring></soap:Fault>" % e
        data = envelope(body)
        self.send_response(status)
        self.send_header("Content-Type", "text/xml; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def log_message(self, *args):
        pass


os.makedirs(folder, exist_ok=True)
print("ready", flush=True)
HTTPServer(("127.0.0.1", port), Handler).serve_forever()
