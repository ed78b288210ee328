#!/usr/bin/env python3
"""Stand-in server: the Data Transport Agent web service and the HTTP receiver, on 127.0.0.1.

It stands in for the vendor's server, which cannot be had here. One small program answers:

* the DTA web service (SOAP 1.1, document/literal, namespace http://tempuri.org/) that
  TorteTo's DTAWebService calls through SydaRaDBSynchInterface.DBSynchServer.SynchInterface:
    UploadCompressedTable(CompressedTable)                    deflated (zlib) UTF-8 DataSet XML
    DeleteRecordsCompressed(CompressedTable, ColumnNames, ColumnTypes)
    CreateDatabaseStructure(TableName, Columns)               the serialized column list
  Each answers a SynchReturn (Success, Message, IsNonRecoverableServerError).
* the HTTP receiver of SynchHttpRequest (name/value pairs in the request headers) and
  SynchHttpGET (the same pairs in the query string): actiontype, id, ROW_UPLOADTYPE,
  StartRow_<n> and row_<n>_<column>. It answers <success>, <error> and <message>.

It decodes what it receives and stores each accepted call as an XML file in its own folder
(NNNN_<action>_<table>.xml, numbered in arrival order). A request that is wrong gets an error
answer: a user id or password that is not the configured one, data that does not decompress
or parse, uploaded rows for a table whose structure was never sent or with columns outside it,
deleted rows without their key columns, an unknown action. With --max-rows, an upload past that
many stored rows gets a non-recoverable error (the storage is full).

Usage: dta_server.py --folder DIR [--port N] [--user ID --password PWD] [--max-rows N]
With --port 0 (the default) it takes a free port. Its first line on stdout is its address,
"listening on http://127.0.0.1:<port>/"; the transports take that address as their own
setting (WebServiceURL).
"""
import argparse
import base64
import http.server
import os
import re
import sys
import threading
import urllib.parse
import zlib
import xml.etree.ElementTree as ET
from http.cookies import SimpleCookie
from xml.sax.saxutils import escape

SOAP_ENV = "http://schemas.xmlsoap.org/soap/envelope/"
SERVICE_NS = "http://tempuri.org/"
USER_COOKIE = "mglksop4"
PASSWORD_COOKIE = "i34jm549d"


class RequestError(Exception):
    """A request that is wrong: answered with Success false (non-recoverable if marked)."""

    def __init__(self, message, non_recoverable=False):
        super().__init__(message)
        self.non_recoverable = non_recoverable


def local(tag):
    return tag.rsplit("}", 1)[-1]


class Store:
    """The server's own folder: the received calls, and the structures of the tables."""

    def __init__(self, folder, max_rows):
        self.folder = folder
        self.max_rows = max_rows
        self.rows_stored = 0
        self.structures = {}
        self.lock = threading.Lock()
        os.makedirs(folder, exist_ok=True)
        self.sequence = len(os.listdir(folder))

    def save(self, action, table, xml_text):
        with self.lock:
            self.sequence += 1
            safe = re.sub(r"[^A-Za-z0-9_.-]", "_", table)
            path = os.path.join(self.folder, "%04d_%s_%s.xml" % (self.sequence, action, safe))
            with open(path, "w", encoding="utf-8") as f:
                f.write(xml_text)
            return path

    def count_rows(self, rows):
        with self.lock:
            if self.max_rows is not None and self.rows_stored + rows > self.max_rows:
                raise RequestError("The storage is full (at most %d rows)" % self.max_rows, True)
            self.rows_stored += rows


def dataset_rows(xml_text):
    """The rows of a DataSet's GetXml text: (table name, [(column, value), ...]) per row."""
    try:
        root = ET.fromstring(xml_text)
    except ET.ParseError as e:
        raise RequestError("The data is not valid XML (%s)" % e)
    rows = []
    for row in root:
        rows.append((local(row.tag), [(local(c.tag), c.text or "") for c in row]))
    if not rows:
        raise RequestError("No rows were sent")
    if len({t for t, _ in rows}) != 1:
        raise RequestError("Rows of more than one table were sent")
    return rows


def rows_to_xml(table, rows):
    out = ["<NewDataSet>"]
    for cells in rows:
        out.append("  <%s>" % table)
        out.extend("    <%s>%s</%s>" % (c, escape(v), c) for c, v in cells)
        out.append("  </%s>" % table)
    out.append("</NewDataSet>")
    return "\n".join(out) + "\n"


class Handler(http.server.BaseHTTPRequestHandler):
    protocol_version = "HTTP/1.1"
    server_version = "DTAStandIn/1.0"

    def log_message(self, fmt, *args):
        sys.stderr.write("dta_server: " + (fmt % args) + "\n")

    def reply(self, status, body, content_type):
        data = body.encode("utf-8")
        self.send_response(status)
        self.send_header("Content-Type", content_type)
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    # ---- the HTTP receiver (SynchHttpRequest, SynchHttpGET) ----

    def do_GET(self):
        url = urllib.parse.urlsplit(self.path)
        if url.path.endswith("/latestversion.txt"):
            # The update check (?product=&version=): the latest version, read from the folder's file.
            with open(os.path.join(self.server.store.folder, "latestversion.txt"), encoding="utf-8") as f:
                return self.reply(200, f.read().strip(), "text/plain; charset=utf-8")
        query = urllib.parse.parse_qsl(url.query, keep_blank_values=True)
        pairs = query if any(k == "actiontype" for k, _ in query) else list(self.headers.items())
        try:
            message = self.receive(pairs)
            answer = "<success>true</success><error></error><message>%s</message>" % escape(message)
        except RequestError as e:
            answer = "<success>false</success><error>%s</error><message></message>" % escape(str(e))
        self.reply(200, "<response>%s</response>" % answer, "text/xml; charset=utf-8")

    def receive(self, pairs):
        values = {}
        for k, v in pairs:
            values.setdefault(k.lower(), v)
        for name in ("actiontype", "id", "row_uploadtype"):
            if name not in values:
                raise RequestError("The request has no %s" % name)
        self.check_user(values["id"], None)
        action, table = values["actiontype"], values["row_uploadtype"]
        if action not in ("create", "delete") and not action.startswith("createtable_"):
            raise RequestError("Unknown action '%s'" % action)
        starts = sorted(int(k[len("startrow_"):]) for k in values if re.fullmatch(r"startrow_\d+", k))
        if not starts:
            raise RequestError("No rows were sent")
        rows = []
        for n in starts:
            prefix = "row_%d_" % n
            rows.append([(k[len(prefix):], v) for k, v in pairs if k.lower().startswith(prefix)])
        if action == "create":
            self.server.store.count_rows(len(rows))
        kind = "structure" if action.startswith("createtable_") else action
        self.server.store.save("http" + kind, table, rows_to_xml(table, rows))
        return "%d rows received" % len(rows)

    # ---- the DTA web service (SOAP) ----

    def do_POST(self):
        length = int(self.headers.get("Content-Length") or 0)
        body = self.rfile.read(length)
        action = (self.headers.get("SOAPAction") or "").strip('"')
        try:
            method = ET.fromstring(body).find("{%s}Body" % SOAP_ENV)[0]
        except (ET.ParseError, TypeError, IndexError):
            return self.fault("The request is not a SOAP message")
        name = local(method.tag)
        handler = {"UploadCompressedTable": self.upload, "DeleteRecordsCompressed": self.delete,
                   "CreateDatabaseStructure": self.structure}.get(name)
        if handler is None or action != SERVICE_NS + name or method.tag != "{%s}%s" % (SERVICE_NS, name):
            return self.fault("Unknown method '%s'" % action)
        args = {local(a.tag): a for a in method}
        try:
            self.check_user(self.cookie(USER_COOKIE), self.cookie(PASSWORD_COOKIE))
            success, message, non_recoverable = True, handler(args), False
        except RequestError as e:
            success, message, non_recoverable = False, str(e), e.non_recoverable
        result = ("<{0}Response xmlns=\"{1}\"><{0}Result><Success>{2}</Success><Message>{3}</Message>"
                  "<IsNonRecoverableServerError>{4}</IsNonRecoverableServerError></{0}Result></{0}Response>"
                  ).format(name, SERVICE_NS, str(success).lower(), escape(message), str(non_recoverable).lower())
        self.reply(200, self.envelope(result), "text/xml; charset=utf-8")

    def envelope(self, inner):
        return ('<?xml version="1.0" encoding="utf-8"?><soap:Envelope xmlns:soap="%s" '
                'xmlns:xsi="http://www.w3.org/2001/XMLSchema-instance" xmlns:xsd="http://www.w3.org/2001/XMLSchema">'
                "<soap:Body>%s</soap:Body></soap:Envelope>" % (SOAP_ENV, inner))

    def fault(self, message):
        self.reply(500, self.envelope("<soap:Fault><faultcode>soap:Client</faultcode><faultstring>%s</faultstring>"
                                      "</soap:Fault>" % escape(message)), "text/xml; charset=utf-8")

    def cookie(self, name):
        jar = SimpleCookie(self.headers.get("Cookie") or "")
        return jar[name].value if name in jar else ""

    def check_user(self, user, password):
        if self.server.user is not None and user != self.server.user:
            raise RequestError("The user id '%s' is not known" % user, True)
        if password is not None and self.server.password is not None and password != self.server.password:
            raise RequestError("The password is not valid", True)

    @staticmethod
    def decompress(arg):
        try:
            return zlib.decompress(base64.b64decode((arg.text or "").strip(), validate=True)).decode("utf-8")
        except Exception as e:
            raise RequestError("The data could not be decompressed (%s)" % e)

    def known_columns(self, table, rows):
        columns = self.server.store.structures.get(table.lower())
        if columns is None:
            raise RequestError("The structure of table '%s' has not been sent" % table)
        for _, cells in rows:
            for c, _ in cells:
                if c.lower() not in columns:
                    raise RequestError("Table '%s' has no column '%s'" % (table, c))

    def upload(self, args):
        xml_text = self.decompress(args.get("CompressedTable", ET.Element("x")))
        rows = dataset_rows(xml_text)
        table = rows[0][0]
        self.known_columns(table, rows)
        self.server.store.count_rows(len(rows))
        self.server.store.save("upload", table, xml_text)
        return "%d rows stored" % len(rows)

    def delete(self, args):
        xml_text = self.decompress(args.get("CompressedTable", ET.Element("x")))
        rows = dataset_rows(xml_text)
        table = rows[0][0]
        names = [n for n in (args["ColumnNames"].text or "").split(",") if n] if "ColumnNames" in args else []
        types = [t for t in (args["ColumnTypes"].text or "").split(",") if t] if "ColumnTypes" in args else []
        if not names or len(names) != len(types):
            raise RequestError("The key columns and their types do not match")
        for _, cells in rows:
            present = {c.lower() for c, _ in cells}
            missing = [n for n in names if n.lower() not in present]
            if missing:
                raise RequestError("The rows have no key column '%s'" % missing[0])
        keys = "".join('<Key Name="%s" Type="%s"/>' % (escape(n), escape(t)) for n, t in zip(names, types))
        self.server.store.save("delete", table, "<DeleteRecords>%s%s</DeleteRecords>\n" % (keys, xml_text))
        return "%d rows deleted" % len(rows)

    def structure(self, args):
        table = (args["TableName"].text or "").strip() if "TableName" in args else ""
        if not table:
            raise RequestError("No table name was sent")
        holder = args.get("Columns")
        columns = [] if holder is None or len(holder) == 0 else list(holder[0])
        names = [(c.findtext("{%s}DisplayName" % SERVICE_NS) or c.findtext("DisplayName") or "") for c in columns]
        if not names or "" in names:
            raise RequestError("No columns were sent for table '%s'" % table)
        self.server.store.structures[table.lower()] = {n.lower() for n in names}
        self.server.store.save("structure", table, ET.tostring(holder, encoding="unicode") + "\n")
        return ""


def main():
    p = argparse.ArgumentParser(description="Stand-in DTA web service and HTTP receiver")
    p.add_argument("--folder", required=True, help="where the received data is stored")
    p.add_argument("--port", type=int, default=0)
    p.add_argument("--user", help="the only user id accepted (any, if not given)")
    p.add_argument("--password", help="the only web service password accepted (any, if not given)")
    p.add_argument("--max-rows", type=int, help="uploads past this many rows are refused for good")
    a = p.parse_args()
    server = http.server.ThreadingHTTPServer(("127.0.0.1", a.port), Handler)
    server.store = Store(a.folder, a.max_rows)
    server.user, server.password = a.user, a.password
    print("listening on http://127.0.0.1:%d/" % server.server_address[1], flush=True)
    try:
        server.serve_forever()
    except KeyboardInterrupt:
        pass


if __name__ == "__main__":
    main()
