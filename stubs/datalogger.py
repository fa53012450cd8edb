#!/usr/bin/env python3
"""Stand-in for the weigh-in-motion data logger (a device that can't be had here).

Serves the logger's hourly export over HTTP Digest (MD5, qop=auth) from a records file:
    python3 datalogger.py PORT USERNAME PASSWORD RECORDS.csv
GET /export/stge<date>%20<time>.stlt<date>%20<time>/-h (or .stle, end included) answers a header
line of column names, then every record whose time stamp (column 4) falls in that span, oldest first.
"""
import hashlib
import os
import re
import sys
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import unquote

REALM = "datalogger"
HEADER = ("VehicleId,Site,Device,Record,TimeStamp,Lane,ErrorCode,Error,WarningCode,Warning,Class,"
          "Direction,Flags,MoveStatus,FrontToFront,BackToFront,Duration,Length,GrossWeight,Imbalance,"
          "Acceleration,Speed,Temperature,AxleCount,WeightUnit,SpeedUnit,LengthUnit,Axles")
EXPORT = re.compile(r"^/export/stge(\S+ \S+)\.(stlt|stle)(\S+ \S+)/-h$")
DIGEST_PARAM = re.compile(r'(\w+)=(?:"([^"]*)"|([^,\s]*))')


def md5(text):
    return hashlib.md5(text.encode()).hexdigest()


class Handler(BaseHTTPRequestHandler):
    nonces = set()

    def do_GET(self):
        if not self.authorized():
            nonce = os.urandom(16).hex()
            self.nonces.add(nonce)
            self.send_response(401)
            self.send_header("WWW-Authenticate", 'Digest realm="%s", qop="auth", nonce="%s", algorithm=MD5' % (REALM, nonce))
            self.send_header("Content-Length", "0")
            self.end_headers()
            return
        match = EXPORT.match(unquote(self.path))
        if not match:
            self.send_error(404)
            return
        start, kind, end = match.groups()
        body = "\r\n".join([HEADER] + records(start, end, kind == "stle")).encode()
        self.send_response(200)
        self.send_header("Content-Type", "text/plain")
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)

    def authorized(self):
        auth = self.headers.get("Authorization", "")
        if not auth.startswith("Digest "):
            return False
        p = {m.group(1): m.group(2) if m.group(2) is not None else m.group(3) for m in DIGEST_PARAM.finditer(auth[7:])}
        if p.get("username") != USERNAME or p.get("nonce") not in self.nonces:
            return False
        ha1 = md5("%s:%s:%s" % (USERNAME, REALM, PASSWORD))
        ha2 = md5("%s:%s" % (self.command, p.get("uri", "")))
        expected = md5(":".join([ha1, p["nonce"], p.get("nc", ""), p.get("cnonce", ""), p.get("qop", ""), ha2]))
        return p.get("response") == expected


def records(start, end, end_included):
    with open(RECORDS) as f:
        lines = [line.strip() for line in f if line.strip()]
    stamp = lambda line: line.split(",")[4][:19]
    chosen = [l for l in lines if start <= stamp(l) and (stamp(l) <= end if end_included else stamp(l) < end)]
    return sorted(chosen, key=lambda l: l.split(",")[4])


if __name__ == "__main__":
    PORT, USERNAME, PASSWORD, RECORDS = int(sys.argv[1]), sys.argv[2], sys.argv[3], sys.argv[4]
    ThreadingHTTPServer(("127.0.0.1", PORT), Handler).serve_forever()
