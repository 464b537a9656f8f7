#!/usr/bin/env python3
"""Stand-in for the Eltelix Extension Server (Discovery) and the WealthPoint server.

Answers the two SOAP 1.1 operations that the Ping dialog calls: Discovery's Ping sends back its
s argument and WealthPoint's Ping answers true. Any other request gets a SOAP fault. It takes
requests in origin form and, as a proxy would see them, in absolute form (POST http://host/path).

Usage: python3 stubs/eltelix_server.py [PORT]   (default 8765, on 127.0.0.1)
"""
import sys
import xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler, HTTPServer
from xml.sax.saxutils import escape

SOAP = "http://schemas.xmlsoap.org/soap/envelope/"
DISCOVERY = "http://tempuri.org/WSEServer/Service1"
WEALTHPOINT = "http://tempuri.org/DES/WealthPoint"


def envelope(body):
    return ('<?xml version="1.0" encoding="utf-8"?>'
            f'<soap:Envelope xmlns:soap="{SOAP}"><soap:Body>{body}</soap:Body></soap:Envelope>')


def answer(request):
    """Returns (HTTP status, body) for the SOAP request body given."""
    try:
        body = ET.fromstring(request).find(f"{{{SOAP}}}Body")
        call = body[0] if body is not None and len(body) else None
    except ET.ParseError:
        call = None
    if call is not None and call.tag == f"{{{DISCOVERY}}}Ping":
        s = call.findtext(f"{{{DISCOVERY}}}s") or ""
        return 200, f'<PingResponse xmlns="{DISCOVERY}"><PingResult>{escape(s)}</PingResult></PingResponse>'
    if call is not None and call.tag == f"{{{WEALTHPOINT}}}Ping":
        return 200, f'<PingResponse xmlns="{WEALTHPOINT}"><PingResult>true</PingResult></PingResponse>'
    name = escape(call.tag if call is not None else "no operation")
    return 500, f"<soap:Fault><faultcode>soap:Client</faultcode><faultstring>Not served: {name}</faultstring></soap:Fault>"


class Handler(BaseHTTPRequestHandler):
    def do_POST(self):
        status, body = answer(self.rfile.read(int(self.headers.get("Content-Length", 0))))
        data = envelope(body).encode("utf-8")
        self.send_response(status)
        self.send_header("Content-Type", "text/xml; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)
        print(f"{self.path} -> {status}", flush=True)

    def log_message(self, *args):
        pass


if __name__ == "__main__":
    port = int(sys.argv[1]) if len(sys.argv) > 1 else 8765
    print(f"Eltelix server stand-in on http://127.0.0.1:{port}/", flush=True)
    HTTPServer(("127.0.0.1", port), Handler).serve_forever()
