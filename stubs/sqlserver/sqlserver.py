#!/usr/bin/env python3
"""SQL Server stand-in for the import monitor (001_setupSIAF): not SQL Server.

It speaks TDS 7.4 over TCP on 127.0.0.1 to the program's own System.Data.SqlClient and runs each
SQL batch on SQLite, one file <data folder>/<database>.db per database name that the login carries.
A database file that does not exist is refused at login, as SQL Server refuses an unknown database.

    python3 stubs/sqlserver/sqlserver.py <port> <data folder>
"""
import os, re, socketserver, sqlite3, struct, sys

COLLATION = bytes([0x09, 0x04, 0xD0, 0x00, 0x34])


def b_varchar(text):
    return bytes([len(text)]) + text.encode("utf-16-le")


def done(status=0, count=0):
    return struct.pack("<BHHQ", 0xFD, status, 0, count)


def error(number, severity, message):
    body = struct.pack("<iBB", number, 1, severity) + struct.pack("<H", len(message)) + message.encode("utf-16-le")
    body += b_varchar("sqlserver-stub") + b_varchar("") + struct.pack("<i", 1)
    return struct.pack("<BH", 0xAA, len(body)) + body + done(0x02)


def result_set(names, rows):
    """COLMETADATA, a ROW per row and DONE with the row count; each column's values decide its type."""
    kinds = []
    for i in range(len(names)):
        values = [row[i] for row in rows if row[i] is not None]
        if values and all(isinstance(v, int) for v in values):
            kinds.append("int")
        elif values and all(isinstance(v, (int, float)) for v in values):
            kinds.append("float")
        else:
            kinds.append("str")
    out = struct.pack("<BH", 0x81, len(names))
    for name, kind in zip(names, kinds):
        out += struct.pack("<IH", 0, 0x0001)  # user type, nullable
        out += {"int": b"\x26\x08", "float": b"\x6D\x08", "str": b"\xE7\x40\x1F" + COLLATION}[kind]
        out += b_varchar(name)
    for row in rows:
        out += b"\xD1"
        for value, kind in zip(row, kinds):
            if kind == "str":
                data = None if value is None else str(value).encode("utf-16-le")
                out += b"\xFF\xFF" if data is None else struct.pack("<H", len(data)) + data
            elif value is None:
                out += b"\x00"
            else:
                out += struct.pack("<Bq" if kind == "int" else "<Bd", 8, value)
    return out + done(0x10, len(rows))


def to_sqlite(sql):
    """The T-SQL stays as the program wrote it; what SQLite says otherwise is rewritten here."""
    top = re.match(r"\s*select\s+top\s+(\d+)\s+(.*?)\s*;?\s*$", sql, re.I | re.S)
    return f"select {top.group(2)} limit {top.group(1)}" if top else sql


class Connection(socketserver.BaseRequestHandler):
    def read_message(self):
        data = b""
        while True:
            header = self.recv_exactly(8)
            if header is None:
                return None, None
            kind, status, length = struct.unpack(">BBH", header[:4])
            data += self.recv_exactly(length - 8) or b""
            if status & 0x01:  # end of message; the reset bit of a pooled connection is ignored
                return kind, data

    def recv_exactly(self, size):
        data = b""
        while len(data) < size:
            chunk = self.request.recv(size - len(data))
            if not chunk:
                return None
            data += chunk
        return data

    def send_message(self, data):
        step = self.packet_size - 8
        parts = [data[i:i + step] for i in range(0, len(data), step)] or [b""]
        for number, part in enumerate(parts, 1):
            last = number == len(parts)
            self.request.sendall(struct.pack(">BBHHBB", 0x04, 1 if last else 0, len(part) + 8, 0, number % 256, 0) + part)

    def handle(self):
        self.packet_size, self.db = 4096, None
        while True:
            kind, data = self.read_message()
            if kind is None:
                break
            if kind == 0x12:  # PRELOGIN: version 15.0, encryption not supported, no MARS
                options = [(0, struct.pack(">IH", 0x0F000000, 0)), (1, b"\x02"), (4, b"\x00")]
                offset, head, body = 5 * len(options) + 1, b"", b""
                for token, value in options:
                    head += struct.pack(">BHH", token, offset + len(body), len(value))
                    body += value
                self.send_message(head + b"\xFF" + body)
            elif kind == 0x10:
                self.send_message(self.login(data))
            elif kind == 0x01:
                self.send_message(self.batch(data))
            elif kind == 0x06:  # attention
                self.send_message(done(0x20))
            else:
                self.send_message(error(50000, 16, f"The stand-in does not take TDS message type {kind}."))
        if self.db:
            self.db.close()

    def login(self, data):
        self.packet_size = struct.unpack_from("<I", data, 8)[0] or 4096
        offset, length = struct.unpack_from("<HH", data, 68)
        name = data[offset:offset + 2 * length].decode("utf-16-le")
        path = os.path.join(self.server.folder, name + ".db")
        if not name or not os.path.isfile(path):
            return error(4060, 11, f'Cannot open database "{name}" requested by the login. The login failed.')
        self.db = sqlite3.connect(path, isolation_level=None)
        ack = struct.pack("<B", 1) + bytes([0x74, 0x00, 0x00, 0x04]) + b_varchar("sqlserver-stub") + bytes([15, 0, 0, 0])
        return struct.pack("<BH", 0xAD, len(ack)) + ack + done()

    def batch(self, data):
        headers = struct.unpack_from("<I", data, 0)[0]
        sql = data[headers:].decode("utf-16-le")
        try:
            cursor = self.db.execute(to_sqlite(sql))
            if cursor.description is None:
                return done(0x10, max(cursor.rowcount, 0))
            return result_set([column[0] for column in cursor.description], cursor.fetchall())
        except sqlite3.Error as problem:
            return error(50000, 16, str(problem))


class Server(socketserver.ThreadingTCPServer):
    daemon_threads = allow_reuse_address = True


if __name__ == "__main__":
    server = Server(("127.0.0.1", int(sys.argv[1])), Connection)
    server.folder = sys.argv[2]
    print(f"sqlserver stand-in on 127.0.0.1:{sys.argv[1]}, databases in {sys.argv[2]}", flush=True)
    server.serve_forever()
