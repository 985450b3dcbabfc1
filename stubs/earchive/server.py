#!/usr/bin/env python3
"""Stand-in for the e-archive service that TallaRen's EArchiveClient calls: plain HTTP SOAP 1.1
(BasicHttpBinding), dispatching on SOAPAction, over an in-memory archive of logical documents
(LDoc) with metadata, a transfer queue, an event log, one root node and a fixed pipeline.
An unknown GUID answers a SOAP fault with an EArchiveException detail. Usage: server.py [port]"""
import datetime, sys, threading, uuid, xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer

SOAP = "http://schemas.xmlsoap.org/soap/envelope/"
NS = "http://earchive.gama-system.com/services"
FAULT_NS = "http://schemas.datacontract.org/2004/07/GamaSystem.EArchive.ServiceA3"
XS = "http://www.w3.org/2001/XMLSchema"
ROOT_NODE = "00000000-0000-0000-0000-000000000001"
PIPELINE = ["Receive", "Validate", "Store", "Index"]
# The element that each Get...Schema describes, with its child elements (None: any content).
SCHEMAS = {"GetSendLDocSchema": ("LDoc", None), "GetLDocSchema": ("LDoc", None), "GetPDocSchema": ("LDoc", None),
           "GetSearchLDocsSchema": ("Search", None), "GetSearchEventsSchema": ("Search", None),
           "GetSetLDocMetadataSchema": ("LDocMetadata", None),
           "GetLDocQueueSchema": ("Queue", ["Guid"]), "GetTransferLDocQueueSchema": ("LDocs", ["LDoc"]),
           "GetNodesSchema": ("Nodes", ["Node"]), "GetStatisticsSchema": ("Statistics", ["LDocs", "Queued", "Events"]),
           "GetPipelineSchema": ("Pipeline", ["Step"])}

docs, queue, events, lock = {}, [], [], threading.Lock()


class Fault(Exception):
    pass


def el(tag, text=None, *children):
    e = ET.Element(tag)
    e.text = text
    e.extend(children)
    return e


def child(body, name):
    return body.find("{%s}%s" % (NS, name))


def arg_element(body, name):
    holder = child(body, name)
    return holder[0] if holder is not None and len(holder) else None


def arg_guid(body, name):
    guid = (child(body, name).text or "").strip()
    if guid not in docs:
        raise Fault("Unknown document " + guid)
    return guid


def values(element):
    return {c.tag.split("}")[-1]: (c.text or "") for c in element} if element is not None else {}


def metadata(guid):
    d = docs[guid]
    return el("LDocMetadata", None, el("Guid", guid), el("Received", d["received"]), el("Size", str(d["size"])),
              *[el(k, v) for k, v in d["meta"].items()])


def listing(tag, guids, with_doc=False):
    return el(tag, None, *[el("LDoc", None, el("Guid", g), *([docs[g]["doc"]] if with_doc else [])) for g in guids])


def schema(name, children):
    s = ET.Element("{%s}schema" % XS, elementFormDefault="qualified")
    seq = ET.SubElement(ET.SubElement(ET.SubElement(s, "{%s}element" % XS, name=name), "{%s}complexType" % XS),
                        "{%s}sequence" % XS)
    if children is None:
        ET.SubElement(seq, "{%s}any" % XS, processContents="lax", minOccurs="0", maxOccurs="unbounded")
    for c in children or []:
        ET.SubElement(seq, "{%s}element" % XS, name=c, type="xs:string", minOccurs="0", maxOccurs="unbounded")
    return s


def handle(op, body):
    """Returns the operation's result: an element, or text for a plain value, or None."""
    if op == "SendLDoc":
        doc, guid = arg_element(body, "xdkLDoc"), str(uuid.uuid4())
        docs[guid] = {"doc": doc, "received": datetime.datetime.now().isoformat(timespec="seconds"),
                      "size": len(ET.tostring(doc)), "meta": {}}
        return guid, guid
    if op in ("GetLDoc", "GetPDoc"):
        guid = arg_guid(body, "guidLDoc" if op == "GetLDoc" else "guidPDoc")
        return docs[guid]["doc"], guid
    if op in ("GetLDocMetadata", "GetPDocMetadata"):
        guid = arg_guid(body, "guidLDoc" if op == "GetLDocMetadata" else "guidPDoc")
        return metadata(guid), guid
    if op == "SetLDocMetadata":
        given = values(arg_element(body, "xdkLDocMetadata"))
        guid = given.pop("Guid", "")
        if guid not in docs:
            raise Fault("Unknown document " + guid)
        docs[guid]["meta"].update(given)
        return None, guid
    if op == "SearchLDocs":
        wanted = values(arg_element(body, "xdkSearch"))
        return listing("LDocs", [g for g, d in docs.items()
                                 if all(d["meta"].get(k) == v for k, v in wanted.items())]), ""
    if op == "SearchEvents":
        wanted = values(arg_element(body, "xdkSearch"))
        return el("Events", None, *[el("Event", None, *[el(k, v) for k, v in e.items()]) for e in events
                                    if all(e.get(k) == v for k, v in wanted.items())]), ""
    if op == "EnqueueLDoc":
        guid = arg_guid(body, "guidLDoc")
        queue.append(guid)
        return "true", guid
    if op == "DequeueLDoc":
        guid = arg_guid(body, "guidLDoc")
        if guid in queue:
            queue.remove(guid)
        return None, guid
    if op == "ClearLDocQueue":
        queue.clear()
        return None, ""
    if op == "GetLDocQueueStatus":
        return ("Ready" if queue else "Empty"), ""
    if op == "GetLDocQueue":
        return el("Queue", None, *[el("Guid", g) for g in queue]), ""
    if op == "TransferLDocQueue":
        moved = listing("LDocs", queue, with_doc=True)
        queue.clear()
        return moved, ""
    if op == "GetNodes":
        return el("Nodes", None, el("Node", None, el("Guid", ROOT_NODE), el("Name", "Archive"))), ""
    if op == "GetNodesBelow":
        node = (child(body, "guidNode").text or "").strip()
        if node != ROOT_NODE:
            raise Fault("Unknown node " + node)
        return listing("Nodes", list(docs)), node
    if op == "GetStatistics":
        return el("Statistics", None, el("LDocs", str(len(docs))), el("Queued", str(len(queue))),
                  el("Events", str(len(events)))), ""
    if op == "GetPipeline":
        return el("Pipeline", None, *[el("Step", s) for s in PIPELINE]), ""
    if op in SCHEMAS:
        return schema(*SCHEMAS[op]), ""
    if op == "IsRunning":
        return "true", ""
    raise KeyError(op)


class Handler(BaseHTTPRequestHandler):
    log_message = lambda self, *a: None

    def do_POST(self):
        op = (self.headers.get("SOAPAction") or "").strip('"').rsplit("/", 1)[-1]
        envelope = ET.fromstring(self.rfile.read(int(self.headers.get("Content-Length") or 0)))
        body = envelope.find("{%s}Body" % SOAP)[0]
        try:
            with lock:
                result, guid = handle(op, body)
                events.append({"Operation": op, "Guid": guid, "Time": datetime.datetime.now().isoformat()})
        except Fault as f:
            detail = ET.Element("{%s}EArchiveException" % FAULT_NS)
            return self.reply(500, el("{%s}Fault" % SOAP, None, el("faultcode", "s:Client"), el("faultstring", str(f)),
                                      el("detail", None, detail)))
        except KeyError:
            return self.reply(500, el("{%s}Fault" % SOAP, None, el("faultcode", "s:Client"),
                                      el("faultstring", "Unknown operation " + op)))
        answer = el("{%s}%sResponse" % (NS, op))
        if result is not None:
            holder = ET.SubElement(answer, "{%s}%sResult" % (NS, op))
            if isinstance(result, str):
                holder.text = result
            else:
                holder.append(result)
        self.reply(200, answer)

    def reply(self, status, inner):
        envelope = el("{%s}Envelope" % SOAP, None, el("{%s}Body" % SOAP, None, inner))
        data = ET.tostring(envelope, encoding="utf-8", xml_declaration=True)
        self.send_response(status)
        self.send_header("Content-Type", "text/xml; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)


if __name__ == "__main__":
    ET.register_namespace("s", SOAP)
    ET.register_namespace("xs", XS)
    ThreadingHTTPServer(("127.0.0.1", int(sys.argv[1]) if len(sys.argv) > 1 else 8721), Handler).serve_forever()
