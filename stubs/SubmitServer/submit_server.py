#!/usr/bin/env python3
"""Stand-in for the email submission server that EmailSubmit posts to (the real one cannot be had).

Listens on 127.0.0.1 and takes the form EmailSubmit posts (fields x, r, t, e), whatever URL the request
names: EmailSubmit keeps its own URL and reaches this server as its HTTP proxy (http_proxy). A well-formed
email address is recorded as one tab-separated line in the record file and answered with the success text;
anything else is answered with another text and not recorded. Each request is also logged to stdout.

usage: submit_server.py [port] [record-file]   (port 0 picks a free one; it is printed on the first line)
"""
import http.server
import os
import re
import sys
import urllib.parse

SUCCESS = "Your email address has been successfully submitted to vendor.example."
EMAIL = re.compile(r"^[^@\s]+@[^@\s]+\.[^@\s]+$")
RECORD = sys.argv[2] if len(sys.argv) > 2 else os.path.join(os.path.dirname(os.path.abspath(__file__)), "submissions.txt")


class Handler(http.server.BaseHTTPRequestHandler):
    protocol_version = "HTTP/1.1"  # answers Expect: 100-continue

    def do_POST(self):
        body = self.rfile.read(int(self.headers.get("Content-Length", 0))).decode("ascii", "replace")
        form = urllib.parse.parse_qs(body, keep_blank_values=True)
        field = lambda name: form.get(name, [""])[0]
        accepted = EMAIL.match(field("x")) is not None
        if accepted:
            with open(RECORD, "a", encoding="utf-8") as record:
                record.write("\t".join(field(name) for name in ("x", "r", "t", "e")) + "\n")
        reply = (SUCCESS if accepted else "The email address is not valid.").encode("ascii")
        print("POST %s %s %s" % (self.path, field("x"), "accepted" if accepted else "refused"), flush=True)
        self.send_response(200)
        self.send_header("Content-Type", "text/plain")
        self.send_header("Content-Length", str(len(reply)))
        self.end_headers()
        self.wfile.write(reply)

    def log_message(self, format, *args):
        pass


server = http.server.HTTPServer(("127.0.0.1", int(sys.argv[1]) if len(sys.argv) > 1 else 8025), Handler)
print("listening on %d" % server.server_port, flush=True)
server.serve_forever()
