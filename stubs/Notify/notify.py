#!/usr/bin/env python3
"""Stand-in for the web page that 010_TelnoMex notifies after a backup or integrity check.

Usage: notify.py PORT FILE

An HTTP server on 127.0.0.1:PORT that answers every GET with 200 "OK" and appends its path and
query (e.g. "/SetFechaBackup.aspx?Key=AB12&Tipo=0") as one line to FILE.
"""
import sys
from http.server import BaseHTTPRequestHandler, HTTPServer

port, log = int(sys.argv[1]), sys.argv[2]


class Handler(BaseHTTPRequestHandler):
    def do_GET(self):
        with open(log, "a") as f:
            f.write(self.path + "\n")
        self.send_response(200)
        self.send_header("Content-Length", "2")
        self.end_headers()
        self.wfile.write(b"OK")

    def log_message(self, *args):
        pass


print("ready", flush=True)
HTTPServer(("127.0.0.1", port), Handler).serve_forever()
