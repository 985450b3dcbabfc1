#!/usr/bin/env python3
"""Stand-in for the document server that 001_ObnolixApiWrapper calls: its JSON-RPC API
(POST /<directory>/json.rpc, single calls and batches) and its File endpoint (POST /<directory>/File
uploads, GET /<directory>/File/<id> downloads), over an in-memory store seeded from a data folder
(users.json, entities.json, files/<id>/<name>) and a packages folder (<app id>/<version>/...).
Usage: server.py [--port 8731] [--directory obnolix] [--data DIR] [--packages DIR]
The eInvoiceSigner extension makes the stand-in's own signature (a SHA-256 digest of the document
and an HMAC of it with a key new at each start), not a XAdES one, and eInvoiceChecker verifies only
that scheme; its XSD check looks only at the root element, ID and IssueDate."""
import argparse, base64, copy, datetime, email.parser, email.policy, hashlib, hmac, json, os, re, secrets, threading, uuid
import xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer

HERE = os.path.dirname(os.path.abspath(__file__))
COOKIE = "obnolix.e3.session"
UBL = {"inv": "urn:oasis:names:specification:ubl:schema:xsd:Invoice-2",
       "cac": "urn:oasis:names:specification:ubl:schema:xsd:CommonAggregateComponents-2",
       "cbc": "urn:oasis:names:specification:ubl:schema:xsd:CommonBasicComponents-2"}
DS = "http://www.w3.org/2000/09/xmldsig#"
SIGNING_KEY = secrets.token_bytes(32)  # the stand-in's own signing key, new at each start


def sha1hex(text):
    return hashlib.sha1(text.encode("utf-8")).hexdigest()


class RpcError(Exception):
    def __init__(self, message, data=None, code=-32000):
        super().__init__(message)
        self.message, self.data, self.code = message, data if data is not None else message, code


class NotFound(Exception):
    pass


# ---- filters: `A = 'x'`, `A <> null`, `A starts 'x'`, AND / OR, parentheses, `MAX(Field)` ----
TOKEN = re.compile(r"\s*(?:(\()|(\))|'((?:[^']|'')*)'|(<>|=|starts\b)|(\w+))", re.I)


def tokens(text):
    pos, out = 0, []
    while pos < len(text.rstrip()):
        m = TOKEN.match(text, pos)
        if not m:
            raise RpcError("Invalid filter", text)
        pos = m.end()
        if m.group(3) is not None:
            out.append(("str", m.group(3).replace("''", "'")))
        else:
            out.append(("sym", (m.group(1) or m.group(2) or m.group(4) or m.group(5))))
    return out


def parse_filter(text):
    """Returns a predicate over a row."""
    toks = tokens(text or "")
    if not toks:
        return lambda row: True

    def expr(i):
        left, i = term(i)
        while i < len(toks) and toks[i][1].lower() == "or":
            right, i = term(i + 1)
            left = (lambda a, b: lambda r: a(r) or b(r))(left, right)
        return left, i

    def term(i):
        left, i = factor(i)
        while i < len(toks) and toks[i][1].lower() == "and":
            right, i = factor(i + 1)
            left = (lambda a, b: lambda r: a(r) and b(r))(left, right)
        return left, i

    def factor(i):
        if toks[i] == ("sym", "("):
            inner, i = expr(i + 1)
            return inner, i + 1
        field, op, (kind, value) = toks[i][1], toks[i + 1][1].lower(), toks[i + 2]
        value = None if kind == "sym" and value.lower() == "null" else value

        def test(row):
            have = row.get(field)
            have = None if have is None else (str(have).lower() if isinstance(have, bool) else str(have))
            if op == "=":
                return have == value
            if op == "<>":
                return have != value
            return have is not None and value is not None and have.startswith(value)
        return test, i + 3

    predicate, _ = expr(0)
    return predicate


class Store:
    def __init__(self, data_dir, packages_dir):
        self.lock = threading.RLock()
        self.packages = packages_dir
        self.users = json.load(open(os.path.join(data_dir, "users.json"), encoding="utf-8"))
        self.entities = json.load(open(os.path.join(data_dir, "entities.json"), encoding="utf-8"))
        self.files, self.challenges, self.sessions = {}, {}, {}
        for received in self.entities.get("eInvoiceInbox", []):  # received while the stand-in runs
            received.setdefault("DatumUraPrejema", datetime.datetime.now().isoformat(timespec="seconds"))
        files_dir = os.path.join(data_dir, "files")
        for file_id in (os.listdir(files_dir) if os.path.isdir(files_dir) else []):
            for name in os.listdir(os.path.join(files_dir, file_id)):
                self.files[file_id] = (name, open(os.path.join(files_dir, file_id, name), "rb").read())

    @staticmethod
    def key(entity):
        return (entity or "").split("/")[-1]

    def rows(self, entity):
        return self.entities.setdefault(self.key(entity), [])

    def select(self, params):
        rows, flt = self.rows(params.get("entity")), (params.get("filter") or "").strip()
        m = re.fullmatch(r"MAX\((\w+)\)", flt, re.I)
        if m:
            have = [r for r in rows if r.get(m.group(1)) is not None]
            rows = [max(have, key=lambda r: int(r[m.group(1)]))] if have else []
        else:
            rows = [r for r in rows if parse_filter(flt)(r)]
        if params.get("orderBy"):
            rows = sorted(rows, key=lambda r: str(r.get(params["orderBy"].strip()) or ""))
        if params.get("take"):
            rows = rows[:int(params["take"])]
        fields = [f.strip() for f in (params.get("select") or "").split(",") if f.strip()]
        return [{f: r.get(f) for f in fields} if fields else dict(r) for r in rows]

    def create(self, entity, values):
        row = dict(values, Id=values.get("Id") or str(uuid.uuid4()))
        self.rows(entity).append(row)
        return row

    def put_file(self, name, content):
        file_id = str(uuid.uuid4())
        self.files[file_id] = (name, content)
        return file_id

    def file_of(self, link):
        """The stored file that a "File/<id>?..." link names, as (id, name, content)."""
        file_id = (link or "").split("File/", 1)[-1].split("?")[0]
        if file_id not in self.files:
            raise RpcError("File not found", "No stored file for '%s'." % link)
        return (file_id,) + self.files[file_id]

    def find(self, row_id):
        """The row with that Id in any entity, with its entity name."""
        for name, rows in self.entities.items():
            for row in rows:
                if row.get("Id") == row_id:
                    return name, row
        raise RpcError("Row not found", "No row with Id '%s'." % row_id)

    def xml_of(self, row):
        """The stored XML file that one of the row's "File/..." fields names."""
        for value in row.values():
            if isinstance(value, str) and value.startswith("File/"):
                file_id, name, content = self.file_of(value)
                if name.lower().endswith(".xml"):
                    return file_id, name, content
        raise RpcError("No XML", "The row names no stored XML file.")

    def session_user(self, session):
        user = self.sessions.get(session)
        if user is None:
            raise RpcError("Not authenticated", "Session is missing or has expired.", -32001)
        return user


METHODS = {}


def method(name, public=False):
    def register(fn):
        METHODS[name] = (fn, public)
        return fn
    return register


@method("Auth.IdentifyUsername", public=True)
def identify(store, params, ctx):
    challenge = secrets.token_hex(16)
    store.challenges[challenge] = params.get("username", "")
    return challenge


@method("Auth.AuthenticateUsername", public=True)
def authenticate(store, params, ctx):
    username = store.challenges.pop(params.get("challenge"), None)
    user = next((u for u in store.users if u["username"].lower() == (username or "").lower()), None)
    if user is None or params.get("proof") != sha1hex(
            sha1hex(user["password"] + sha1hex(user["username"][::-1])) + params["challenge"]):
        raise RpcError("Invalid username or password.", "Authentication failed for '%s'." % username, -32002)
    session = secrets.token_hex(20)
    store.sessions[session] = user
    ctx["set_cookie"] = session
    return True


@method("Auth.GetSessionInfo")
def session_info(store, params, ctx):
    user = ctx["user"]
    return {"User": {"Name": user["name"], "PrimaryUsername": user["username"],
                     "AuthenticationDetails": {"Username": user["username"]}},
            "Organization": user.get("organization") or {}}


@method("Auth.SignOut")
def sign_out(store, params, ctx):
    store.sessions.pop(ctx["session"], None)
    return True


@method("Auth.AcquireSessionTransferNonce")
def nonce(store, params, ctx):
    return secrets.token_hex(16)


@method("Data.GetEntityData")
def get_entity_data(store, params, ctx):
    data = store.select(params)
    return {"count": len(data), "data": data}


@method("Data.GetTableData")
def get_table_data(store, params, ctx):
    def sql(v):
        return "NULL" if v is None else "'%s'" % str(v).replace("'", "''")
    return {"data": ["INSERT INTO %s (%s) VALUES (%s);" % (store.key(params["entity"]), ", ".join(r),
                                                          ", ".join(sql(v) for v in r.values()))
                     for r in store.select(params)]}


@method("Data.Create")
def data_create(store, params, ctx):
    row = store.create(params["entity"], params.get("values") or {})
    return {"values": [dict(row, id=row["Id"])]}


@method("Data.Modify")
def data_modify(store, params, ctx):
    rows = [r for r in store.rows(params["entity"]) if parse_filter(params.get("filter"))(r)]
    for row in rows:
        row.update(params.get("values") or {})
    return {"count": len(rows)}


@method("AutoUpdate.GetVersion", public=True)
def get_version(store, params, ctx):
    folder = os.path.join(store.packages, os.path.basename(params.get("id") or ""))
    versions = [v for v in (os.listdir(folder) if os.path.isdir(folder) else []) if re.fullmatch(r"[\d.]+", v)]
    if not versions:
        raise NotFound()
    return max(versions, key=lambda v: tuple(int(p) for p in v.split(".")))


@method("AutoUpdate.GetPackage", public=True)
def get_package(store, params, ctx):
    folder = os.path.join(store.packages, os.path.basename(params.get("id") or ""),
                          os.path.basename(params.get("version") or ""))
    if not os.path.isdir(folder):
        raise NotFound()
    package = {}
    for root, _, names in os.walk(folder):
        for name in names:
            path = os.path.join(root, name)
            package[os.path.relpath(path, folder)] = base64.b64encode(open(path, "rb").read()).decode()
    return package


def text(element, path):
    found = element.find(path, UBL)
    return found.text.strip() if found is not None and found.text else None


def parse_invoice(store, content, entity, row_id):
    """Reads a UBL 2.1 invoice into a master row (its header) and detail rows (its lines), stored
    in entity and entity_Postavke; row_id names a master row to update."""
    try:
        root = ET.fromstring(content)
    except ET.ParseError as e:
        raise RpcError("Invalid XML", "XML is not well-formed: %s" % e)
    master = {"StevilkaRacuna": text(root, "cbc:ID"), "DatumRacuna": text(root, "cbc:IssueDate"),
              "Izdajatelj": text(root, "cac:AccountingSupplierParty/cac:Party/cac:PartyName/cbc:Name"),
              "ZnesekRacuna": text(root, "cac:LegalMonetaryTotal/cbc:PayableAmount")}
    key = store.key(entity)
    existing = [r for r in store.rows(entity) if row_id and r.get("Id") == row_id]
    row = existing[0] if existing else store.create(entity, {})
    row.update(master)
    lines = [store.create(entity + "_Postavke", {"Zap_st": i + 1, "Naziv": text(line, "cac:Item/cbc:Name"),
                                                   "Kolicina": text(line, "cbc:InvoicedQuantity"),
                                                   "Znesek": text(line, "cbc:LineExtensionAmount"), key + "MC": row["Id"]})
             for i, line in enumerate(root.findall("cac:InvoiceLine", UBL))]
    return {"master": {"id": row["Id"]}, "details": {key + "_Postavke": lines}}


@method("Xml.Parse")
def xml_parse(store, params, ctx):
    _, _, content = store.file_of(params.get("xml"))
    return parse_invoice(store, content, params.get("entity"), params.get("id"))


@method("Xml.ParseEx")
def xml_parse_ex(store, params, ctx):
    row = params.get("row") or {}
    source = [r for r in store.rows(row.get("entity")) if r.get("Id") == row.get("id")]
    if not source:
        raise RpcError("Row not found", "No row with Id '%s'." % row.get("id"))
    _, _, content = store.file_of(source[0].get(row.get("field") or "Racun"))
    return parse_invoice(store, content, params.get("entity"), params.get("id"))


def digest(root):
    """SHA-256 of the document's canonical form without its signature."""
    unsigned = copy.deepcopy(root)
    for signature in unsigned.findall("{%s}Signature" % DS):
        unsigned.remove(signature)
    return base64.b64encode(hashlib.sha256(ET.canonicalize(ET.tostring(unsigned)).encode()).digest()).decode()


def check_invoice(store, row_id):
    try:
        _, row = store.find(row_id)
        root = ET.fromstring(store.xml_of(row)[2])
    except (RpcError, ET.ParseError) as e:
        return {"id": row_id, "status": "error", "details": getattr(e, "data", str(e))}
    signature = root.find("{%s}Signature" % DS)
    valid = False
    if signature is not None:
        value = signature.findtext("{%(ds)s}SignedInfo/{%(ds)s}Reference/{%(ds)s}DigestValue" % {"ds": DS})
        mac = base64.b64encode(hmac.new(SIGNING_KEY, (value or "").encode(), hashlib.sha256).digest()).decode()
        valid = value == digest(root) and signature.findtext("{%s}SignatureValue" % DS) == mac
    xsd = root.tag == "{%s}Invoice" % UBL["inv"] and text(root, "cbc:ID") is not None and text(root, "cbc:IssueDate") is not None
    return {"id": row_id, "status": "ok", "signature": str(signature is not None), "valid": str(valid),
            "xsdvalid": str(xsd), "details": "Signed." if signature is not None else "Not signed."}


def sign_invoice(store, row_id):
    try:
        _, row = store.find(row_id)
        file_id, name, content = store.xml_of(row)
        root = ET.fromstring(content)
    except (RpcError, ET.ParseError) as e:
        return {"id": row_id, "status": "error", "reason": getattr(e, "data", str(e))}
    if root.find("{%s}Signature" % DS) is not None:
        return {"id": row_id, "status": "error", "reason": "The invoice is already signed."}
    value = digest(root)
    signature = ET.SubElement(root, "{%s}Signature" % DS)
    reference = ET.SubElement(ET.SubElement(signature, "{%s}SignedInfo" % DS), "{%s}Reference" % DS, URI="")
    ET.SubElement(reference, "{%s}DigestValue" % DS).text = value
    ET.SubElement(signature, "{%s}SignatureValue" % DS).text = base64.b64encode(
        hmac.new(SIGNING_KEY, value.encode(), hashlib.sha256).digest()).decode()
    store.files[file_id] = (name, ET.tostring(root, encoding="utf-8", xml_declaration=True))
    return {"id": row_id, "status": "ok", "reason": ""}


def deploy_invoice(store, row_id):
    try:
        store.find(row_id)[1]["Poslano"] = datetime.datetime.now().isoformat(timespec="seconds")
        return {"id": row_id, "status": "ok"}
    except RpcError:
        return {"id": row_id, "status": "error"}


def import_invoices(store, args):
    """Moves the received invoices of the dates given into PF_eRacuni."""
    inbox = store.rows("eInvoiceInbox")
    moved = [r for r in inbox if args.get("FromDate", "") <= r["DatumUraPrejema"][:10] <= args.get("ToDate", "9999")]
    for received in moved:
        inbox.remove(received)
        store.create("PF_eRacuni", dict(received, Id=str(uuid.uuid4()), Status="Prejet"))
    return {"imported": len(moved)}


@method("Extension.Execute")
def extension(store, params, ctx):
    name, args = params.get("extension"), params.get("args") or {}
    if name == "eInvoiceImporter":
        return import_invoices(store, args)
    if name == "eInvoiceChecker":
        return [check_invoice(store, i) for i in args.get("Ids") or []]
    if name == "eInvoiceSigner":
        return [sign_invoice(store, i) for i in args.get("Ids") or []]
    if name == "eInvoiceDeployer":
        return {"invoices": [deploy_invoice(store, i) for i in args.get("Ids") or []]}
    raise RpcError("Unknown extension", name)


def pdf(lines):
    """A one-page PDF that shows the lines of text."""
    body = "BT /F1 12 Tf 50 780 Td " + " ".join("(%s) Tj 0 -16 Td" % l.replace("\\", "\\\\").replace("(", "\\(").replace(")", "\\)")
                                                for l in lines) + " ET"
    objects = ["<< /Type /Catalog /Pages 2 0 R >>", "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
               "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Contents 4 0 R /Resources << /Font << /F1 5 0 R >> >> >>",
               "<< /Length %d >>\nstream\n%s\nendstream" % (len(body), body),
               "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>"]
    out, offsets = "%PDF-1.4\n", []
    for i, obj in enumerate(objects):
        offsets.append(len(out))
        out += "%d 0 obj\n%s\nendobj\n" % (i + 1, obj)
    xref = len(out)
    out += "xref\n0 %d\n0000000000 65535 f \n" % (len(objects) + 1) + "".join("%010d 00000 n \n" % o for o in offsets)
    return (out + "trailer\n<< /Size %d /Root 1 0 R >>\nstartxref\n%d\n%%%%EOF\n" % (len(objects) + 1, xref)).encode("latin-1", "replace")


@method("File.ConvertFileToPdfCloud")
def convert_to_pdf(store, params, ctx):
    file_id, name, content = store.file_of("File/" + (params.get("file") or ""))
    if not content:  # nothing to convert
        return {"status": "error"}
    lines = ["Converted from %s (%d bytes)" % (name, len(content))] + \
        [l for l in content.decode("utf-8", "replace").splitlines() if l.strip()][:40]
    pdf_name = os.path.splitext(name)[0] + ".pdf"
    new_id = store.put_file(pdf_name, pdf(lines))
    if params.get("deleteSource"):
        del store.files[file_id]
    return {"uri": "File/" + new_id, "details": {"file": {"name": pdf_name}}}


def run(store, call, ctx):
    """Answers one call: {"id", "result"} or {"id", "error"}."""
    name, params = call.get("method"), call.get("params") or {}
    try:
        if name not in METHODS:
            raise RpcError("Method not found", name, -32601)
        fn, public = METHODS[name]
        ctx["user"] = store.sessions.get(ctx["session"]) if public else store.session_user(ctx["session"])
        return {"id": call.get("id"), "result": fn(store, params, ctx)}
    except RpcError as e:
        return {"id": call.get("id"), "error": {"code": e.code, "message": e.message, "data": e.data}}
    except NotFound:
        raise
    except Exception as e:  # a call the store cannot carry out
        return {"id": call.get("id"), "error": {"code": -32603, "message": "Internal error", "data": repr(e)}}


def run_batch(store, calls, ctx):
    """Runs the entries in order; in a $.BeginSynchronizedBatch {transaction: true} batch a failing
    entry undoes the changes that the batch made. The two markers answer with an empty result."""
    answers, snapshot = [], None
    for call in calls:
        if call.get("method") == "$.BeginSynchronizedBatch":
            if (call.get("params") or {}).get("transaction"):
                snapshot = copy.deepcopy(store.entities)
            answers.append({"id": call.get("id"), "result": {}})
        elif call.get("method") == "$.EndSynchronizedBatch":
            answers.append({"id": call.get("id"), "result": {}})
        else:
            answers.append(run(store, call, ctx))
    if snapshot is not None and any("error" in a for a in answers):
        store.entities = snapshot
    return answers


class Handler(BaseHTTPRequestHandler):
    log_message = lambda self, *a: None
    store = None
    directory = ""

    def path_of(self, rest):
        return "/" + "/".join(p for p in (self.directory, rest) if p)

    def session(self):
        m = re.search(r"(?:^|;\s*)%s=([^;]+)" % re.escape(COOKIE), self.headers.get("Cookie") or "")
        return m.group(1) if m else None

    def do_POST(self):
        body = self.rfile.read(int(self.headers.get("Content-Length") or 0))
        path = self.path.split("?")[0]
        with self.store.lock:
            if path == self.path_of("json.rpc"):
                ctx = {"session": self.session()}
                request = json.loads(body)
                try:
                    answer = run_batch(self.store, request, ctx) if isinstance(request, list) else run(self.store, request, ctx)
                except NotFound:
                    return self.reply(404, b"Not found", "text/plain")
                cookie = None
                if ctx.get("set_cookie"):
                    expires = (datetime.datetime.utcnow() + datetime.timedelta(days=7)).strftime("%a, %d %b %Y %H:%M:%S GMT")
                    cookie = "%s=%s; Path=%s; Expires=%s" % (COOKIE, ctx["set_cookie"], self.path_of(""), expires)
                return self.reply(200, json.dumps(answer).encode(), "application/json", cookie=cookie)
            if path == self.path_of("File"):
                if self.session() not in self.store.sessions:
                    return self.reply(200, json.dumps({"success": "false", "error": {
                        "code": -32001, "message": "Not authenticated", "data": "Not authenticated"}}).encode(), "application/json")
                message = email.parser.BytesParser(policy=email.policy.HTTP).parsebytes(
                    b"Content-Type: " + self.headers["Content-Type"].encode() + b"\r\n\r\n" + body)
                part = next((p for p in message.iter_parts() if p.get_filename()), None)
                if part is None:
                    return self.reply(200, json.dumps({"success": "false", "error": {
                        "code": -32602, "message": "No file", "data": "No file part in the upload."}}).encode(), "application/json")
                file_id = self.store.put_file(part.get_filename(), part.get_payload(decode=True))
                return self.reply(200, json.dumps({"success": "true", "id": file_id}).encode(), "application/json")
        self.reply(404, b"Not found", "text/plain")

    def do_GET(self):
        path = self.path.split("?")[0]
        prefix = self.path_of("File/")
        if path.startswith(prefix) and path[len(prefix):] in self.store.files:
            name, content = self.store.files[path[len(prefix):]]
            return self.reply(200, content, "application/octet-stream",
                              disposition='inline; filename="%s"' % name)
        # A missing file is answered without Content-Disposition, as the client expects.
        self.reply(200, b"", "application/octet-stream")

    def reply(self, status, data, content_type, cookie=None, disposition=None):
        self.send_response(status)
        self.send_header("Content-Type", content_type)
        self.send_header("Content-Length", str(len(data)))
        if cookie:
            self.send_header("Set-Cookie", cookie)
        if disposition:
            self.send_header("Content-Disposition", disposition)
        self.end_headers()
        self.wfile.write(data)


def main():
    args = argparse.ArgumentParser()
    args.add_argument("--port", type=int, default=8731)
    args.add_argument("--directory", default="obnolix")
    args.add_argument("--data", default=os.path.join(HERE, "data"))
    args.add_argument("--packages", default=os.path.join(HERE, "packages"))
    options = args.parse_args()
    Handler.store = Store(options.data, options.packages)
    Handler.directory = options.directory.strip("/")
    ThreadingHTTPServer(("127.0.0.1", options.port), Handler).serve_forever()


if __name__ == "__main__":
    main()
