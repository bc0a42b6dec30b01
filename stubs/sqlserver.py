#!/usr/bin/env python3
"""Stand-in for the law-office suite's SQL Server: a small TDS server on loopback.

It holds catalogs made from SQL scripts in SQLite, checks each login's user, password and
catalog, and hands each statement with its parameters to SQLite. It answers only what
System.Data.SqlClient sends for these programs: PRELOGIN, LOGIN7 (TDS 7.4, in the clear),
SQL batches and RPC calls of sp_executesql with NVARCHAR and INTN parameters.

    python3 stubs/sqlserver.py PORT USER PASSWORD CATALOG=SCRIPT.sql [CATALOG=SCRIPT.sql ...]
"""
import socketserver
import sqlite3
import struct
import sys
import threading

PRELOGIN, LOGIN7, SQLBATCH, RPC, REPLY = 0x12, 0x10, 0x01, 0x03, 0x04
SP_EXECUTESQL = 10
NVARCHAR, INTN, FLTN = 0xE7, 0x26, 0x6D
COLLATION = bytes([0x09, 0x04, 0xD0, 0x00, 0x34])  # Latin1_General_CI_AS
DONE_ERROR, DONE_COUNT = 0x02, 0x10


class Failure(Exception):
    """A server error: number, class and message, sent back as an ERROR token."""

    def __init__(self, number, severity, message):
        super().__init__(message)
        self.number, self.severity = number, severity


def b_varchar(text):
    data = text.encode('utf-16-le')
    return bytes([len(data) // 2]) + data


def us_varchar(text):
    data = text.encode('utf-16-le')
    return struct.pack('<H', len(data) // 2) + data


def token(kind, body):
    return bytes([kind]) + struct.pack('<H', len(body)) + body


def envchange(kind, new, old):
    return token(0xE3, bytes([kind]) + new + old)


def done(status=0, count=0):
    return bytes([0xFD]) + struct.pack('<HHQ', status, 0, count)


def error(failure):
    body = struct.pack('<iBB', failure.number, 1, failure.severity) + us_varchar(str(failure))
    return token(0xAA, body + b_varchar('sqlserver-stub') + b_varchar('') + struct.pack('<i', 1))


def column_type(values):
    """NVARCHAR unless every value that is there is an integer or a float."""
    present = [v for v in values if v is not None]
    for kind, python_type in ((INTN, int), (FLTN, float)):
        if present and all(type(v) is python_type for v in present):
            return kind
    return NVARCHAR


def result(description, rows):
    kinds = [column_type([row[i] for row in rows]) for i in range(len(description))]
    out = bytearray([0x81]) + struct.pack('<H', len(kinds))
    for kind, column in zip(kinds, description):
        out += struct.pack('<IHB', 0, 0x0001, kind)
        out += struct.pack('<H', 8000) + COLLATION if kind == NVARCHAR else bytes([8])
        out += b_varchar(column[0])
    for row in rows:
        out.append(0xD1)
        for kind, value in zip(kinds, row):
            if kind == NVARCHAR:
                data = None if value is None else str(value).encode('utf-16-le')
                out += struct.pack('<H', 0xFFFF) if data is None else struct.pack('<H', len(data)) + data
            elif value is None:
                out.append(0)
            else:
                out += bytes([8]) + struct.pack('<q' if kind == INTN else '<d', value)
    return bytes(out)


class Reader:
    """Reads the fields of one request's payload in order."""

    def __init__(self, data, pos=0):
        self.data, self.pos = data, pos

    def take(self, size):
        self.pos += size
        return self.data[self.pos - size:self.pos]

    def unpack(self, fmt):
        return struct.unpack(fmt, self.take(struct.calcsize(fmt)))[0]

    def text(self, chars):
        return self.take(2 * chars).decode('utf-16-le')

    def value(self):
        """One parameter's TYPE_INFO and value."""
        kind = self.unpack('<B')
        if kind == NVARCHAR:
            self.take(2 + len(COLLATION))
            size = self.unpack('<H')
            return None if size == 0xFFFF else self.take(size).decode('utf-16-le')
        if kind == INTN:
            self.take(1)
            size = self.unpack('<B')
            return int.from_bytes(self.take(size), 'little', signed=True) if size else None
        raise Failure(8016, 16, f'Parameter type 0x{kind:02X} is not supported.')


class Server(socketserver.ThreadingTCPServer):
    daemon_threads = True
    allow_reuse_address = True

    def __init__(self, port, user, password, catalogs):
        super().__init__(('127.0.0.1', port), Session)
        self.user, self.password, self.catalogs = user, password, {}
        self.lock = threading.Lock()
        for name, script in catalogs:
            db = sqlite3.connect(':memory:', check_same_thread=False)
            with open(script, encoding='utf-8') as f:
                db.executescript(f.read())
            self.catalogs[name.lower()] = (name, db)


class Session(socketserver.BaseRequestHandler):
    def receive(self):
        """One whole message: its type and its payload, or None when the client has gone."""
        payload, last = bytearray(), False
        while not last:
            header = self.read(8)
            if header is None:
                return None
            kind, status, length = struct.unpack('>BBH', header[:4])
            payload += self.read(length - 8) or b''
            last = status & 0x01
        return kind, bytes(payload)

    def read(self, size):
        data = b''
        while len(data) < size:
            chunk = self.request.recv(size - len(data))
            if not chunk:
                return None
            data += chunk
        return data

    def send(self, payload, size=4096):
        chunks = [payload[i:i + size - 8] for i in range(0, len(payload), size - 8)] or [b'']
        for number, chunk in enumerate(chunks, 1):
            last = 1 if number == len(chunks) else 0
            header = struct.pack('>BBHHBB', REPLY, last, len(chunk) + 8, 0, number % 256, 0)
            self.request.sendall(header + chunk)

    def handle(self):
        self.db = None
        while True:
            message = self.receive()
            if message is None:
                return
            kind, payload = message
            try:
                if kind == PRELOGIN:
                    self.send(self.prelogin())
                    continue
                if kind == LOGIN7:
                    self.send(self.login(payload))
                    continue
                if self.db is None:
                    raise Failure(18456, 14, 'The connection has not logged in.')
                if kind == SQLBATCH:
                    statement = payload[struct.unpack('<I', payload[:4])[0]:].decode('utf-16-le')
                    self.send(self.execute(statement, {}))
                elif kind == RPC:
                    self.send(self.rpc(payload))
                else:
                    raise Failure(8009, 16, f'Requests of type 0x{kind:02X} are not supported.')
            except Failure as failure:
                self.send(error(failure) + done(DONE_ERROR))
                if kind == LOGIN7:
                    return

    def prelogin(self):
        """VERSION and ENCRYPTION: encryption not supported, so the login comes in the clear."""
        options = [(0, bytes([15, 0, 0x07, 0xD0, 0, 0])), (1, bytes([2]))]
        offset, head, body = 5 * len(options) + 1, b'', b''
        for option, data in options:
            head += struct.pack('>BHH', option, offset + len(body), len(data))
            body += data
        return head + b'\xff' + body

    def login(self, payload):
        def field(at):
            offset, chars = struct.unpack('<HH', payload[at:at + 4])
            return payload[offset:offset + 2 * chars]

        user = field(40).decode('utf-16-le')
        password = bytes(((b ^ 0xA5) >> 4) | (((b ^ 0xA5) & 0x0F) << 4) for b in field(44))
        if user != self.server.user or password.decode('utf-16-le') != self.server.password:
            raise Failure(18456, 14, f"Login failed for user '{user}'.")
        catalog = field(68).decode('utf-16-le') or next(iter(self.server.catalogs.values()))[0]
        if catalog.lower() not in self.server.catalogs:
            raise Failure(4060, 11, f'Cannot open database "{catalog}" requested by the login. '
                                    'The login failed.')
        name, self.db = self.server.catalogs[catalog.lower()]
        version = bytes([0x74, 0, 0, 4])
        ack = token(0xAD, bytes([1]) + version + b_varchar('sqlserver-stub') + bytes([15, 0, 7, 208]))
        return (envchange(1, b_varchar(name), b_varchar('')) + envchange(7, bytes([5]) + COLLATION, b'\0')
                + ack + envchange(4, b_varchar('4096'), b_varchar('4096')) + done())

    def rpc(self, payload):
        request = Reader(payload, struct.unpack('<I', payload[:4])[0])
        name_length = request.unpack('<H')
        procedure = request.unpack('<H') if name_length == 0xFFFF else request.text(name_length)
        if procedure != SP_EXECUTESQL:
            raise Failure(2812, 16, f"Could not find stored procedure '{procedure}'.")
        request.take(2)
        values = []
        while request.pos < len(payload):
            name = request.text(request.unpack('<B'))
            request.take(1)
            values.append((name.lstrip('@'), request.value()))
        # @stmt and @params come first; @params only declares types, which SQLite does without.
        return self.execute(values[0][1], dict(values[2:]))

    def execute(self, statement, parameters):
        with self.server.lock:
            try:
                cursor = self.db.execute(statement, parameters)
                rows = cursor.fetchall()
                self.db.commit()
            except sqlite3.Error as e:
                raise Failure(50000, 16, str(e))
        if cursor.description is None:
            return done(DONE_COUNT, max(cursor.rowcount, 0))
        return result(cursor.description, rows) + done(DONE_COUNT, len(rows))


def main(argv):
    if len(argv) < 5:
        sys.exit(__doc__)
    catalogs = [entry.split('=', 1) for entry in argv[4:]]
    server = Server(int(argv[1]), argv[2], argv[3], catalogs)
    print(f'listening on 127.0.0.1:{argv[1]}', flush=True)
    server.serve_forever()


if __name__ == '__main__':
    main(sys.argv)
