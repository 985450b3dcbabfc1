#!/usr/bin/env python3
"""Stand-in for TalriMex's three outside SOAP 1.1 services (document/literal wrapped), on loopback:
PrsInfo.PrsDataFind (register), Service1.VrniPP / HraniDpi (partners, stored files) and
Iskalnik2.Isci (taxpayers). Each searches its own data file in data/; matching ignores case.
Usage: server.py [port] [store folder for HraniDpi]"""
import html, json, os, sys, xml.etree.ElementTree as ET
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer

HERE = os.path.dirname(os.path.abspath(__file__))
SOAP = "http://schemas.xmlsoap.org/soap/envelope/"
PRS_NS, FIN_NS, DDV_NS = "http://www.ajpes.si/wsPrs/PrsInfo", "namesp", "http://ddv.zentalix.com/"
PRS_DOC = "http://www.ajpes.si/xml_sheme/prs-info/PrsDataFind"
STORE = sys.argv[2] if len(sys.argv) > 2 else os.path.join(HERE, "stored")


def load(name):
    with open(os.path.join(HERE, "data", name), encoding="utf-8") as f:
        return json.load(f)


def matches(row, wanted):
    """Every non-empty field given must be contained in the row's field, case ignored."""
    return all(str(row.get(k, "")).lower().find(v.lower()) >= 0 for k, v in wanted.items() if v)


def esc(v):
    return html.escape(str(v), quote=False)


def record(tag, row):
    return "<%s>%s</%s>" % (tag, "".join("<%s>%s</%s>" % (k, esc(v), k) for k, v in row.items()), tag)


def prs_data_find(a):
    wanted = {"Popolno_ime": a.get("sNaziv"), "Maticna": a.get("sMaticna"), "Davcna": a.get("sDavcna"),
              "Naslov": a.get("sNaslov"), "HisnaStevilka": a.get("sHisnaStevilka"), "Posta": a.get("sPosta")}
    found = [r for r in load("prsinfo.json") if matches(r, wanted)][:int(a.get("iMaxRec") or 10)]
    if not found:
        return "PrsDataFind", PRS_NS, [("PrsDataFindResult", "false"), ("sRetVal", esc("Ni zadetkov!"))]
    doc = '<PrsFind xmlns="%s">%s</PrsFind>' % (PRS_DOC, "".join(record("PrsData", r) for r in found))
    return "PrsDataFind", PRS_NS, [("PrsDataFindResult", "true"), ("sRetVal", esc(doc))]


def vrni_pp(a):
    wanted = {"PartnerNaziv1": a.get("sNaziv"), "Maticna": a.get("sMaticna"),
              "PartnerDavcnaStevilka": a.get("sDavcna"), "PartnerUlica": a.get("sNaslov")}
    found = [r for r in load("partners.json") if matches(r, wanted)]
    if not found:
        return "VrniPP", FIN_NS, [("VrniPPResult", "false"), ("lsStr", esc("Ni zadetkov!"))]
    doc = "<PP_Partner>%s</PP_Partner>" % "".join(record("Partner", r) for r in found)
    return "VrniPP", FIN_NS, [("VrniPPResult", "true"), ("lsStr", esc(doc))]


def hrani_dpi(a):
    os.makedirs(STORE, exist_ok=True)
    with open(os.path.join(STORE, os.path.basename(a.get("argA") or "dpi")), "w", encoding="utf-8") as f:
        f.write(a.get("argB") or "")
    return "HraniDpi", FIN_NS, [("HraniDpiResult", "true")]


def isci(a):
    text = (a.get("iskalni_niz") or "").lower()
    out = []
    for z in load("zavezanci.json"):
        if text and any(text in str(z[k]).lower() for k in ("xmlNaziv", "xmlDavcnaStevilka", "xmlMaticnaStevilka")):
            fields = "".join("<%s>%s</%s>" % (k, esc(v), k) for k, v in z.items() if k != "racuni")
            accounts = "".join("<xmlTransakcijskiRacun><xmlTRR>%s</xmlTRR></xmlTransakcijskiRacun>" % esc(t)
                               for t in z["racuni"])
            out.append("<xmlZavezanec>%s<xmlTransakcijskiRacuni>%s</xmlTransakcijskiRacuni></xmlZavezanec>"
                       % (fields, accounts))
    return "Isci", DDV_NS, [("IsciResult", "".join(out))]


ACTIONS = {PRS_NS + "/PrsDataFind": prs_data_find, "namesp/VrniPP": vrni_pp,
           "namesp/HraniDpi": hrani_dpi, DDV_NS + "Isci": isci}


class Handler(BaseHTTPRequestHandler):
    log_message = lambda self, *a: None

    def do_POST(self):
        action = (self.headers.get("SOAPAction") or "").strip('"')
        body = ET.fromstring(self.rfile.read(int(self.headers.get("Content-Length") or 0)))
        call = body.find("{%s}Body" % SOAP)[0]
        args = {c.tag.split("}")[-1]: (c.text or "") for c in call}
        if action not in ACTIONS:
            return self.reply(500, "<soap:Fault><faultcode>soap:Client</faultcode><faultstring>%s</faultstring>"
                                   "</soap:Fault>" % esc("Unknown SOAPAction " + action))
        name, ns, parts = ACTIONS[action](args)
        self.reply(200, '<%sResponse xmlns="%s">%s</%sResponse>'
                   % (name, ns, "".join("<%s>%s</%s>" % (k, v, k) for k, v in parts), name))

    def reply(self, status, inner):
        data = ('<?xml version="1.0" encoding="utf-8"?><soap:Envelope xmlns:soap="%s"><soap:Body>%s'
                '</soap:Body></soap:Envelope>' % (SOAP, inner)).encode("utf-8")
        self.send_response(status)
        self.send_header("Content-Type", "text/xml; charset=utf-8")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)


if __name__ == "__main__":
    ThreadingHTTPServer(("127.0.0.1", int(sys.argv[1]) if len(sys.argv) > 1 else 8711), Handler).serve_forever()
