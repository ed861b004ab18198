# Stands in for SQL Server: speaks enough TDS for SqlClient and runs each statement in SQLite.
# python3 stubs/sqlserver.py SCHEMA.sql [PORT]  listens on 127.0.0.1, port 1433 if none.
import socketserver, sqlite3, struct, sys

db = sqlite3.connect(':memory:', check_same_thread=False, isolation_level=None)
db.executescript(open(sys.argv[1]).read())
NVARCHAR = b'\xe7\x40\x1f\x09\x04\xd0\x00\x34'  # maximum 8,000 bytes, collation


def bvarchar(text):
    return bytes([len(text)]) + text.encode('utf-16-le')


def token(kind, body):
    return bytes([kind]) + struct.pack('<H', len(body)) + body


def done(status, count):
    return struct.pack('<BHHQ', 0xFD, status, 0, count)


def run(sql, args):
    try:
        cur = db.execute(sql, args)
        rows = cur.fetchall()
    except sqlite3.Error as e:
        text = str(e)
        body = struct.pack('<iBBH', 50000, 1, 16, len(text)) + text.encode('utf-16-le') + b'\0\0\0\0\0\0'
        return token(0xAA, body) + done(2, 0)
    if cur.description is None:
        return done(0x10, max(cur.rowcount, 0))
    ints = [{type(r[i]) for r in rows} - {type(None)} == {int} for i in range(len(cur.description))]
    out = b'\x81' + struct.pack('<H', len(ints))
    for d, isint in zip(cur.description, ints):
        out += b'\0\0\0\0\x01\0' + (b'\x26\x08' if isint else NVARCHAR) + bvarchar(d[0])
    for r in rows:
        out += b'\xd1'
        for v, isint in zip(r, ints):
            if v is None:
                out += b'\0' if isint else b'\xff\xff'
            elif isint:
                out += struct.pack('<Bq', 8, v)
            else:
                v = str(v).encode('utf-16-le')
                out += struct.pack('<H', len(v)) + v
    return out + done(0x10, len(rows))


def rpc(data):
    pos, params = struct.unpack_from('<I', data)[0] + 6, []
    while pos < len(data):
        name = data[pos + 1:pos + 1 + 2 * data[pos]].decode('utf-16-le')
        pos += 2 * data[pos] + 2 + len(NVARCHAR)  # name, status, type
        size = struct.unpack_from('<H', data, pos)[0]
        value = None if size == 0xFFFF else data[pos + 2:pos + 2 + size].decode('utf-16-le')
        params.append((name[1:], value))
        pos += 2 + (0 if value is None else size)
    return run(params[0][1], dict(params[2:]))


class Handler(socketserver.StreamRequestHandler):
    def handle(self):
        while True:
            data, last = b'', 0
            while not last:
                header = self.rfile.read(8)
                if len(header) < 8:
                    return
                kind, status, size = struct.unpack('>BBH4x', header)
                data += self.rfile.read(size - 8)
                last = status & 1
            if kind == 0x12:
                reply = bytes.fromhex('00000b000601001100 01ff 0e0000000000 02')
            elif kind == 0x10:
                ack = b'\x01\x74\x00\x00\x04' + bvarchar('stub') + b'\0\0\0\0'
                reply = bytes.fromhex('e308000705 0904d00034 00') + token(0xAD, ack) + done(0, 0)
            elif kind == 0x01:
                reply = run(data[struct.unpack_from('<I', data)[0]:].decode('utf-16-le'), ())
            else:
                reply = rpc(data)
            for i in range(0, len(reply), 4088):
                part = reply[i:i + 4088]
                header = struct.pack('>BBHI', 4, i + 4088 >= len(reply), len(part) + 8, 0)
                self.request.sendall(header + part)


socketserver.ThreadingTCPServer.allow_reuse_address = True
socketserver.ThreadingTCPServer.daemon_threads = True
port = int(sys.argv[2]) if len(sys.argv) > 2 else 1433
socketserver.ThreadingTCPServer(('127.0.0.1', port), Handler).serve_forever()
