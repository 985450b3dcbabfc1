#!/usr/bin/env python3
"""Stand-in for the invoice exchange service that 003_SelraLio calls (plain HTTP):
POST Upload.ashx (multipart: xml, StrankaID, an optional file part) queues the invoice and answers
"OK"; GET Service.ashx?StrankaID=S answers the Zaporedje of the next invoice queued for S (0 when
none); GET ?Zaporedje=N&StrankaID=S gives its XML (Accept: application/xml) or its PDF (Accept:
application/pdf); DELETE ?Zaporedje=N&StrankaID=S takes it off the queue. The queue is a folder,
<StrankaID>/<Zaporedje>.xml and .pdf, copied from data/ when it does not exist yet.
Usage: server.py [port] [queue folder]"""
import email.parser, email.policy, os, re, shutil, sys, threading
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import parse_qs, urlparse

HERE = os.path.dirname(os.path.abspath(__file__))
QUEUE = sys.argv[2] if len(sys.argv) > 2 else os.path.join(HERE, "queue")
LOCK = threading.Lock()


def queued(customer):
    folder = os.path.join(QUEUE, os.path.basename(customer))
    return sorted(int(n[:-4]) for n in (os.listdir(folder) if os.path.isdir(folder) else []) if re.fullmatch(r"\d+\.xml", n))


def item(query, extension):
    return os.path.join(QUEUE, os.path.basename(query.get("StrankaID", [""])[0]),
                        "%d.%s" % (int(query.get("Zaporedje", ["0"])[0]), extension))


class Handler(BaseHTTPRequestHandler):
    log_message = lambda self, *a: None

    def do_POST(self):
        body = self.rfile.read(int(self.headers.get("Content-Length") or 0))
        if not self.path.startswith("/Upload.ashx"):
            return self.reply(404, b"Not found")
        message = email.parser.BytesParser(policy=email.policy.HTTP).parsebytes(
            b"Content-Type: " + (self.headers.get("Content-Type") or "").encode() + b"\r\n\r\n" + body)
        fields = {p.get_param("name", header="content-disposition"): p for p in message.iter_parts()} if message.is_multipart() else {}
        xml, customer = fields.get("xml"), fields.get("StrankaID")
        if xml is None or customer is None or not customer.get_payload(decode=True).strip():
            return self.reply(200, b"ERROR: the post holds no xml or StrankaID")
        customer = os.path.basename(customer.get_payload(decode=True).decode("utf-8").strip())
        with LOCK:
            number = max(queued(customer) or [0]) + 1
            os.makedirs(os.path.join(QUEUE, customer), exist_ok=True)
            with open(os.path.join(QUEUE, customer, "%d.xml" % number), "wb") as f:
                f.write(xml.get_payload(decode=True).rstrip(b"\r\n"))
            scan = next((p for p in fields.values() if p.get_filename()), None)
            if scan is not None:
                with open(os.path.join(QUEUE, customer, "%d.pdf" % number), "wb") as f:
                    f.write(scan.get_payload(decode=True))
        self.reply(200, b"OK")

    def do_GET(self):
        query = parse_qs(urlparse(self.path).query)
        if "Zaporedje" not in query:
            return self.reply(200, str((queued(query.get("StrankaID", [""])[0]) or [0])[0]).encode())
        extension = "pdf" if "application/pdf" in (self.headers.get("Accept") or "") else "xml"
        path = item(query, extension)
        if not os.path.exists(path):
            return self.reply(404, b"Not found")
        self.reply(200, open(path, "rb").read(), "application/pdf" if extension == "pdf" else "application/xml")

    def do_DELETE(self):
        query = parse_qs(urlparse(self.path).query)
        with LOCK:
            found = [p for p in (item(query, "xml"), item(query, "pdf")) if os.path.exists(p)]
            for path in found:
                os.remove(path)
        self.reply(200 if found else 404, b"OK" if found else b"Not found")

    def reply(self, status, data, content_type="text/plain; charset=utf-8"):
        self.send_response(status)
        self.send_header("Content-Type", content_type)
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)


if __name__ == "__main__":
    if not os.path.exists(QUEUE):
        shutil.copytree(os.path.join(HERE, "data"), QUEUE)
    ThreadingHTTPServer(("127.0.0.1", int(sys.argv[1]) if len(sys.argv) > 1 else 8751), Handler).serve_forever()
