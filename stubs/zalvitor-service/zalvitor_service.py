#!/usr/bin/env python3
"""Stand-in for the ZalviTor web service (the SOAP licence and sign-in server that
003_zalvitor/src/ws/Reference.vb calls). It answers the nine RPC/encoded SOAP 1.1 operations on
127.0.0.1 in the shape the generated client sends and parses. It issues no licence: login,
logged, changePcID and refresh always refuse. tellToFriend appends the mail to outbox.txt beside
this file instead of sending it.

Usage: zalvitor_service.py [port]   (or env ZALVITOR_PORT; default 8765)
"""
import datetime
import os
import sys
import xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from xml.sax.saxutils import escape
from zoneinfo import ZoneInfo

NS = "http://localhost/zalvitor/zalvitor.php"
SOAP_NS = "http://schemas.xmlsoap.org/soap/envelope/"
OUTBOX = os.path.join(os.path.dirname(os.path.abspath(__file__)), "outbox.txt")
REFUSAL = "Sign-in refused: this server issues no licence."

ENVELOPE = ('<?xml version="1.0" encoding="UTF-8"?>'
            '<SOAP-ENV:Envelope xmlns:SOAP-ENV="http://schemas.xmlsoap.org/soap/envelope/"'
            ' xmlns:SOAP-ENC="http://schemas.xmlsoap.org/soap/encoding/"'
            ' xmlns:xsd="http://www.w3.org/2001/XMLSchema"'
            ' xmlns:xsi="http://www.w3.org/2001/XMLSchema-instance"'
            ' xmlns:tns="' + NS + '"'
            ' SOAP-ENV:encodingStyle="http://schemas.xmlsoap.org/soap/encoding/">'
            '<SOAP-ENV:Body>%s</SOAP-ENV:Body></SOAP-ENV:Envelope>')


def scalar(name, xsd_type, value):
    return '<%s xsi:type="xsd:%s">%s</%s>' % (name, xsd_type, escape(str(value)), name)


def integer(value):
    return scalar("return", "integer", value)


def refused_user():
    """A tns:userData with return 0; every numeric field is sent, as the client converts them."""
    fields = [scalar("ip", "string", ""), scalar("port", "string", ""),
              scalar("errorID", "integer", 1), scalar("errorMsg", "string", REFUSAL),
              scalar("licence", "integer", 0), scalar("licenceType", "integer", 0),
              scalar("licenceTypeDescription", "string", ""), scalar("return", "integer", 0)]
    return '<return xsi:type="tns:userData">%s</return>' % "".join(fields)


def tell_to_friend(p):
    sender, name, mail = p.get("sender", ""), p.get("name", ""), p.get("mail", "")
    if not (sender and name and "@" in mail):
        return integer(0)
    with open(OUTBOX, "a", encoding="utf-8") as f:
        f.write("Date: %s\nTo: %s <%s>\nSubject: %s recommends the ZalviTor toolbar\n\n"
                "Hello %s,\n%s thinks you would like the ZalviTor toolbar.\n\n"
                % (datetime.datetime.now(datetime.timezone.utc).isoformat(timespec="seconds"),
                   name, mail, sender, name, sender))
    return integer(1)


OPERATIONS = {
    "getUKTime": lambda p: scalar("return", "string",
                                  datetime.datetime.now(ZoneInfo("Europe/London")).strftime("%H:%M")),
    "login": lambda p: refused_user(),
    "logged": lambda p: refused_user(),
    # No sign-in ever succeeds, so there is never a session with highlights.
    "getHighlights": lambda p: '<return xsi:type="SOAP-ENC:Array" SOAP-ENC:arrayType="tns:highlight[0]"></return>',
    "changePcID": lambda p: integer(0),
    "tellToFriend": tell_to_friend,
    "refresh": lambda p: integer(0),
    "isAlive": lambda p: integer(1),
    "logout": lambda p: integer(1),
}


class Handler(BaseHTTPRequestHandler):
    protocol_version = "HTTP/1.1"

    def do_POST(self):
        body = self.rfile.read(int(self.headers.get("Content-Length", 0)))
        try:
            call = ET.fromstring(body).find("{%s}Body" % SOAP_NS)[0]
            ns, op = call.tag[1:].split("}")
            if ns != NS or op not in OPERATIONS:
                raise KeyError(call.tag)
        except (ET.ParseError, TypeError, IndexError, ValueError, KeyError) as e:
            fault = ('<SOAP-ENV:Fault><faultcode>SOAP-ENV:Client</faultcode>'
                     '<faultstring>%s</faultstring></SOAP-ENV:Fault>' % escape("Bad request: %r" % e))
            return self.reply(500, ENVELOPE % fault)
        params = {c.tag.split("}")[-1]: (c.text or "") for c in call}
        result = OPERATIONS[op](params)
        self.reply(200, ENVELOPE % ('<ns1:%sResponse xmlns:ns1="%s">%s</ns1:%sResponse>' % (op, NS, result, op)))

    def log_message(self, format, *args):
        pass

    def reply(self, status, text):
        data = text.encode("utf-8")
        self.send_response(status)
        self.send_header("Content-Type", "text/xml; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)


def main():
    port = int(sys.argv[1] if len(sys.argv) > 1 else os.environ.get("ZALVITOR_PORT", "8765"))
    server = ThreadingHTTPServer(("127.0.0.1", port), Handler)
    print("zalvitor service stand-in on http://127.0.0.1:%d/" % port, flush=True)
    server.serve_forever()


if __name__ == "__main__":
    main()
