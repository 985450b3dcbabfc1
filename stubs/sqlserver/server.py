#!/usr/bin/env python3
"""Stand-in for the local SQL Server that 003_SelraLio calls: a small TDS 7.4 server on loopback over
a SQLite file. It answers PRELOGIN (no encryption), LOGIN7, SQL batches, sp_executesql RPCs and the
RPC of dbo.qerPrejetiRacuniXmlIzmenjava (which stores @strXML and @Posnetek in terPrejetiRacuniXml
and returns 1), with the data types those calls use: nvarchar (and nvarchar(max) as PLP), int,
bigint and varbinary (and varbinary(max) as PLP). The SQL text is run by SQLite as it comes.
Usage: server.py [port] [database file]; a new database file is made from seed.sql."""
import datetime, os, re, socketserver, sqlite3, struct, sys, threading

HERE = os.path.dirname(os.path.abspath(__file__))
COLLATION = bytes([0x09, 0x04, 0xD0, 0x00, 0x34])  # SQL_Latin1_General_CP1_CI_AS
PLP_NULL = 0xFFFFFFFFFFFFFFFF
INTN, NVARCHAR, BIGVARBINARY, BIGBINARY = 0x26, 0xE7, 0xA5, 0xAD
DONE_FINAL, DONE_COUNT, DONE_ERROR = 0x00, 0x10, 0x02
LOCK = threading.Lock()


def open_database(path):
    fresh = not os.path.exists(path)
    db = sqlite3.connect(path, check_same_thread=False, isolation_level=None)
    db.create_function("DataLength", 1, lambda v: None if v is None else len(v.encode("utf-16-le") if isinstance(v, str) else v))
    if fresh:
        db.executescript(open(os.path.join(HERE, "seed.sql"), encoding="utf-8").read())
    return db


def declared_types(db):
    """Column name -> declared type, over every table, to choose each result column's TDS type."""
    types = {}
    for (table,) in db.execute("SELECT name FROM sqlite_master WHERE type = 'table'"):
        for _, name, kind, *_ in db.execute("PRAGMA table_info(%s)" % table):
            types.setdefault(name.lower(), kind.upper())
    return types


# ---- reading requests ----
class Reader:
    def __init__(self, data):
        self.data, self.pos = data, 0

    def take(self, n):
        chunk = self.data[self.pos:self.pos + n]
        self.pos += n
        return chunk

    def unpack(self, fmt):
        return struct.unpack("<" + fmt, self.take(struct.calcsize("<" + fmt)))[0]

    def text(self, chars):
        return self.take(chars * 2).decode("utf-16-le")

    def plp(self):
        total, parts = self.unpack("Q"), []
        if total == PLP_NULL:
            return None
        while True:
            size = self.unpack("I")
            if size == 0:
                return b"".join(parts)
            parts.append(self.take(size))

    def value(self):
        """One parameter's TYPE_INFO and value: intn, nvarchar or (var)binary, max ones as PLP."""
        kind = self.unpack("B")
        if kind == INTN:
            self.unpack("B")
            size = self.unpack("B")
            return struct.unpack("<" + {4: "i", 8: "q"}[size], self.take(size))[0] if size else None
        if kind in (NVARCHAR, BIGVARBINARY, BIGBINARY):
            limit = self.unpack("H")
            if kind == NVARCHAR:
                self.take(5)
            if limit == 0xFFFF:
                raw = self.plp()
            else:
                size = self.unpack("H")
                raw = None if size == 0xFFFF else self.take(size)
            return raw.decode("utf-16-le") if raw is not None and kind == NVARCHAR else raw
        raise ValueError("TDS type 0x%02X is not served by this stand-in" % kind)


def skip_all_headers(reader):
    reader.take(reader.unpack("I") - 4)


def read_rpc(data):
    """Returns (procedure name, [(parameter name, value)])."""
    reader = Reader(data)
    skip_all_headers(reader)
    length = reader.unpack("H")
    name = {10: "sp_executesql"}.get(reader.unpack("H"), "?") if length == 0xFFFF else reader.text(length)
    reader.unpack("H")  # option flags
    params = []
    while reader.pos < len(data) and data[reader.pos] not in (0xFF, 0x80):
        pname = reader.text(reader.unpack("B"))
        reader.unpack("B")  # status flags
        params.append((pname, reader.value()))
    return name, params


# ---- writing responses ----
def b_varchar(text):
    return struct.pack("<B", len(text)) + text.encode("utf-16-le")


def env_change(kind, new, old=b""):
    body = struct.pack("<B", kind) + new + old
    return struct.pack("<BH", 0xE3, len(body)) + body


def done(token, status, count=0):
    return struct.pack("<BHHQ", token, status, 0xC1, count)


def column_type(name, types):
    declared = types.get(name.lower(), "")
    if "BIGINT" in declared:
        return "bigint"
    if "INT" in declared:
        return "int"
    if "BINARY" in declared or "BLOB" in declared:
        return "varbinary"
    return "nvarchar"


def result_set(names, rows, types):
    kinds = [column_type(n, types) for n in names]
    meta = struct.pack("<BH", 0x81, len(names))
    for name, kind in zip(names, kinds):
        meta += struct.pack("<IH", 0, 0x0001)  # user type, nullable
        meta += {"bigint": bytes([INTN, 8]), "int": bytes([INTN, 4]),
                 "nvarchar": bytes([NVARCHAR]) + struct.pack("<H", 0xFFFF) + COLLATION,
                 "varbinary": bytes([BIGVARBINARY]) + struct.pack("<H", 0xFFFF)}[kind]
        meta += b_varchar(name)
    out = meta
    for row in rows:
        out += b"\xD1"
        for value, kind in zip(row, kinds):
            if kind in ("bigint", "int"):
                out += b"\x00" if value is None else struct.pack("<B" + ("q" if kind == "bigint" else "i"), 8 if kind == "bigint" else 4, int(value))
            elif value is None:
                out += struct.pack("<Q", PLP_NULL)
            else:
                raw = value if isinstance(value, bytes) else str(value).encode("utf-16-le")
                out += struct.pack("<QI", len(raw), len(raw)) + raw + (struct.pack("<I", 0) if raw else b"")
    return out


def error(message):
    body = struct.pack("<iBB", 50000, 1, 16) + struct.pack("<H", len(message)) + message.encode("utf-16-le") + \
        b_varchar("stubs/sqlserver") + b_varchar("") + struct.pack("<i", 1)
    return struct.pack("<BH", 0xAA, len(body)) + body


class Session(socketserver.BaseRequestHandler):
    db = None
    packet_size = 4096

    def receive(self):
        """One whole message: (packet type, payload)."""
        payload, kind = b"", None
        while True:
            header = self.exact(8)
            if header is None:
                return None, None
            kind, status, length = header[0], header[1], struct.unpack(">H", header[2:4])[0]
            payload += self.exact(length - 8)
            if status & 0x01:
                return kind, payload

    def exact(self, n):
        data = b""
        while len(data) < n:
            chunk = self.request.recv(n - len(data))
            if not chunk:
                return None
            data += chunk
        return data

    def send(self, payload, kind=0x04):
        size = self.packet_size - 8
        chunks = [payload[i:i + size] for i in range(0, len(payload), size)] or [b""]
        for number, chunk in enumerate(chunks):
            last = number == len(chunks) - 1
            self.request.sendall(struct.pack(">BBHHBB", kind, 0x01 if last else 0x00, len(chunk) + 8, 0, (number + 1) % 256, 0) + chunk)

    def prelogin(self):
        options = [(0x00, bytes([15, 0, 0x07, 0xD0, 0, 0])), (0x01, b"\x02"), (0x02, b"\x00"), (0x03, b""), (0x04, b"\x00")]
        offset, table, data = 5 * len(options) + 1, b"", b""
        for token, value in options:
            table += struct.pack(">BHH", token, offset + len(data), len(value))
            data += value
        self.send(table + b"\xFF" + data)

    def login(self, payload):
        ack = struct.pack("<B", 1) + struct.pack(">I", 0x74000004) + b_varchar("stubs/sqlserver") + bytes([15, 0, 0, 0])
        self.send(env_change(7, struct.pack("<B", 5) + COLLATION, b"\x00") +
                  struct.pack("<BH", 0xAD, len(ack)) + ack + done(0xFD, DONE_FINAL))

    def run_sql(self, sql, params, token):
        with LOCK:
            cursor = self.db.execute(sql, {k.lstrip("@"): v for k, v in params})
            if cursor.description:
                rows = cursor.fetchall()
                return result_set([d[0] for d in cursor.description], rows, declared_types(self.db)) + \
                    done(token, DONE_COUNT, len(rows))
            return done(token, DONE_COUNT, max(cursor.rowcount, 0))

    def store_invoice(self, params):
        values = dict(params)
        with LOCK:
            self.db.execute("INSERT INTO terPrejetiRacuniXml (strXML, Posnetek, Prejeto) VALUES (?, ?, ?)",
                            (values.get("@strXML"), values.get("@Posnetek"), datetime.datetime.now().isoformat()))
        return result_set([""], [(1,)], {"": "INT"}) + done(0xFF, DONE_COUNT, 1) + struct.pack("<Bi", 0x79, 0)

    def handle(self):
        while True:
            kind, payload = self.receive()
            if kind is None:
                return
            try:
                if kind == 0x12:
                    self.prelogin()
                elif kind == 0x10:
                    self.login(payload)
                elif kind == 0x01:
                    reader = Reader(payload)
                    skip_all_headers(reader)
                    self.send(self.run_sql(reader.text((len(payload) - reader.pos) // 2), [], 0xFD))
                elif kind == 0x03:
                    name, params = read_rpc(payload)
                    if name == "sp_executesql":
                        self.send(self.run_sql(params[0][1], params[2:], 0xFF) + done(0xFE, DONE_FINAL))
                    elif re.sub(r"^(dbo\.)", "", name, flags=re.I).lower() == "qerprejetiracunixmlizmenjava":
                        self.send(self.store_invoice(params) + done(0xFE, DONE_FINAL))
                    else:
                        raise ValueError("Could not find stored procedure '%s'." % name)
            except (sqlite3.Error, ValueError) as e:
                self.send(error(str(e)) + done(0xFD, DONE_ERROR))


if __name__ == "__main__":
    Session.db = open_database(sys.argv[2] if len(sys.argv) > 2 else os.path.join(HERE, "SelraLio.db"))
    server = socketserver.ThreadingTCPServer(("127.0.0.1", int(sys.argv[1]) if len(sys.argv) > 1 else 14330), Session)
    server.daemon_threads = True
    server.serve_forever()
