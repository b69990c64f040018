#!/usr/bin/env python3
"""Stand-in for the send-back and ping servers that DataImporter posts to (Sendback.vb,
Sendback.Report.vb, frmUnTrans.vb). Those hosts cannot be reached here. This server listens on
127.0.0.1 and accepts any path:

- a multipart/form-data upload: the file part is kept, its MD5 is checked against the "md5"
  field (400 when they differ), and the fields are kept beside it;
- a form-encoded post (the start-up ping): its fields are kept.

Each accepted request is written to the store folder as NNNN.json (path, kind, fields, and for
an upload the file name, the kept file and md5_ok); the answer is 200 "OK".
Usage: server.py STORE_DIR [PORT]   (port 0 or none: a free port; the port is printed first)
Point the program at it with DATAIMPORTER_SERVER=http://127.0.0.1:PORT.
"""
import hashlib
import json
import os
import sys
import threading
from email.parser import BytesParser
from email.policy import HTTP
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs

STORE = sys.argv[1]
LOCK = threading.Lock()


def keep(record, data=None):
    with LOCK:
        n = len([f for f in os.listdir(STORE) if f.endswith(".json")]) + 1
        if data is not None:
            record["file"] = os.path.join(STORE, "%04d_%s" % (n, record["filename"]))
            with open(record["file"], "wb") as f:
                f.write(data)
        with open(os.path.join(STORE, "%04d.json" % n), "w") as f:
            json.dump(record, f)


class Handler(BaseHTTPRequestHandler):
    def do_POST(self):
        body = self.rfile.read(int(self.headers.get("Content-Length", 0)))
        ctype = self.headers.get("Content-Type", "")
        if ctype.startswith("multipart/form-data"):
            msg = BytesParser(policy=HTTP).parsebytes(
                b"Content-Type: " + ctype.encode() + b"\r\n\r\n" + body)
            fields, data, filename = {}, None, None
            for part in msg.iter_parts():
                name = part.get_param("name", header="content-disposition")
                payload = part.get_payload(decode=True) or b""
                if part.get_filename():
                    filename, data = part.get_filename(), payload
                else:
                    fields[name] = payload.decode("utf-8").strip("\r\n")
            if data is None:
                return self.answer(400, "no file")
            md5_ok = hashlib.md5(data).hexdigest() == fields.get("md5", "")
            keep({"path": self.path, "kind": "upload", "fields": fields,
                  "filename": filename, "md5_ok": md5_ok}, data)
            return self.answer(200 if md5_ok else 400, "OK" if md5_ok else "md5 mismatch")
        fields = {k: v[0] for k, v in parse_qs(body.decode("utf-8"), keep_blank_values=True).items()}
        keep({"path": self.path, "kind": "form", "fields": fields})
        self.answer(200, "OK")

    def answer(self, code, text):
        self.send_response(code)
        self.send_header("Content-Type", "text/plain")
        self.send_header("Content-Length", str(len(text)))
        self.end_headers()
        self.wfile.write(text.encode())

    def log_message(self, *args):
        pass


if __name__ == "__main__":
    os.makedirs(STORE, exist_ok=True)
    server = ThreadingHTTPServer(("127.0.0.1", int(sys.argv[2]) if len(sys.argv) > 2 else 0), Handler)
    print(server.server_address[1], flush=True)
    server.serve_forever()
