#!/usr/bin/env python3
"""STAND-IN for the WhatsApp API that PrileRa.callmebot.sendWhatsapp calls
(GET http://api.callmebot.com/whatsapp.php?phone=..&apikey=..&text=..).

A plain HTTP server on 127.0.0.1:PORT that a run reaches as its HTTP proxy (http_proxy). It records
phone, apikey and text of each request, decoded, as a JSON line in RECORD and answers 200; it answers
400 when phone or apikey is missing.   usage: whatsapp_api.py PORT RECORD
"""
import json
import sys
from http.server import BaseHTTPRequestHandler, HTTPServer
from urllib.parse import parse_qs, urlsplit


class Handler(BaseHTTPRequestHandler):
    def do_GET(self):
        url = urlsplit(self.path)
        query = {k: v[0] for k, v in parse_qs(url.query).items()}
        if url.path != "/whatsapp.php":
            return self.answer(404, "Not found")
        if not query.get("phone") or not query.get("apikey"):
            return self.answer(400, "Phone or APIKey is missing")
        with open(RECORD, "a", encoding="utf-8") as f:
            record = {k: query.get(k, "") for k in ("phone", "apikey", "text")}
            f.write(json.dumps(record, ensure_ascii=False) + "\n")
        self.answer(200, "Message queued")

    def answer(self, code, text):
        body = text.encode()
        self.send_response(code)
        self.send_header("Content-Type", "text/plain")
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)

    def log_message(self, *args):
        pass


PORT, RECORD = int(sys.argv[1]), sys.argv[2]
HTTPServer(("127.0.0.1", PORT), Handler).serve_forever()
