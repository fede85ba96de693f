#!/usr/bin/env python3
"""Stand-in for the mail server that 010_TelnoMex sends its error mails through.

Usage: smtpd.py PORT FOLDER USER PASSWORD

An SMTP server on 127.0.0.1:PORT (Debian's python3-aiosmtpd) that requires STARTTLS, then AUTH
with USER and PASSWORD (others are refused with 535), and writes each mail it accepts to
FOLDER/<n>.eml, after two lines "X-Envelope-From:" and "X-Envelope-To:". Its certificate
(FOLDER/cert.pem, for 127.0.0.1 and localhost) is made with openssl at the first start and
added to Mono's trusted certificates of this user, so Mono's SmtpClient accepts it when
the host is given as localhost.
"""
import os
import shutil
import ssl
import subprocess
import sys
import time

from aiosmtpd.controller import Controller
from aiosmtpd.smtp import AuthResult

port, folder, user, password = int(sys.argv[1]), sys.argv[2], sys.argv[3], sys.argv[4]
os.makedirs(folder, exist_ok=True)
cert, key = os.path.join(folder, "cert.pem"), os.path.join(folder, "key.pem")
if not os.path.exists(cert):
    subprocess.run(["openssl", "req", "-x509", "-newkey", "rsa:2048", "-nodes", "-days", "30",
                    "-subj", "/CN=localhost", "-addext", "subjectAltName=DNS:localhost,IP:127.0.0.1",
                    "-keyout", key, "-out", cert], check=True, capture_output=True)
    # Mono's TLS looks up a trusted certificate by its subject hash in this user's store.
    name = subprocess.run(["openssl", "x509", "-subject_hash", "-noout", "-in", cert], check=True,
                          capture_output=True, text=True).stdout.strip()
    trust = os.path.expanduser("~/.config/.mono/new-certs/Trust")
    os.makedirs(trust, exist_ok=True)
    shutil.copy(cert, os.path.join(trust, name + ".0"))


class Handler:
    async def handle_DATA(self, server, session, envelope):
        name = os.path.join(folder, "%d.eml" % (len([f for f in os.listdir(folder) if f.endswith(".eml")]) + 1))
        with open(name, "wb") as f:
            f.write(b"X-Envelope-From: " + envelope.mail_from.encode() + b"\r\n")
            f.write(b"X-Envelope-To: " + ", ".join(envelope.rcpt_tos).encode() + b"\r\n")
            f.write(envelope.original_content)
        return "250 OK"


def authenticator(server, session, envelope, mechanism, auth_data):
    ok = auth_data.login.decode() == user and auth_data.password.decode() == password
    return AuthResult(success=ok, auth_data=auth_data)


context = ssl.create_default_context(ssl.Purpose.CLIENT_AUTH)
context.load_cert_chain(cert, key)
# Mono's own TLS offers TLS 1.0 with SHA-1 signatures, which OpenSSL's defaults refuse.
context.minimum_version = ssl.TLSVersion.MINIMUM_SUPPORTED
context.set_ciphers("DEFAULT:@SECLEVEL=0")
controller = Controller(Handler(), hostname="127.0.0.1", port=port, tls_context=context,
                        require_starttls=True, authenticator=authenticator, auth_require_tls=True)
controller.start()
print("ready", flush=True)
while True:
    time.sleep(3600)
