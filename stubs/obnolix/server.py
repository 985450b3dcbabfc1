#!/usr/bin/env python3
"""Stand-in for the document server that 001_ObnolixApiWrapper calls: its JSON-RPC API
(POST /<directory>/json.rpc, single calls and batches) and its File endpoint (POST /<directory>/File
uploads, GET /<directory>/File/<id> downloads), over an in-memory store seeded from a data folder
(users.json, entities.json, files/<id>/<name>) and a packages folder (<app id>/<version>/...).
Usage: server.py [--port 8731] [--directory obnolix] [--data DIR] [--packages DIR]"""
import argparse, base64, copy, datetime, email.parser, email.policy, hashlib, json, os, re, secrets, threading, uuid
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer

HERE = os.path.dirname(os.path.abspath(__file__))
COOKIE = "obnolix.e3.session"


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
    entry undoes the changes that the batch made."""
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
