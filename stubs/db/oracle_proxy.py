#!/usr/bin/env python3
"""Stand-in for the Oracle server: a small PostgreSQL wire-protocol relay that turns the Oracle
forms of the given SQL that PostgreSQL's grammar refuses into PostgreSQL's (DELETE without FROM),
and gives result column names in upper case, as Oracle does for names that are not quoted.
Listens on 127.0.0.1:<listen port>, relays to PostgreSQL on 127.0.0.1:<server port>."""
import re, socket, struct, sys, threading

DELETE_NO_FROM = re.compile(rb"^(\s*DELETE\s+)(?!FROM\b)", re.I)

def rewrite(sql):
    return DELETE_NO_FROM.sub(rb"\1FROM ", sql)

def recv_exact(sock, n):
    buf = b""
    while len(buf) < n:
        part = sock.recv(n - len(buf))
        if not part:
            raise EOFError
        buf += part
    return buf

def client_to_server(client, server):
    try:
        (length,) = struct.unpack("!i", recv_exact(client, 4))
        server.sendall(struct.pack("!i", length) + recv_exact(client, length - 4))
        while True:
            kind = recv_exact(client, 1)
            (length,) = struct.unpack("!i", recv_exact(client, 4))
            body = recv_exact(client, length - 4)
            if kind == b"Q":
                body = rewrite(body[:-1]) + b"\0"
            elif kind == b"P":
                name, rest = body.split(b"\0", 1)
                query, params = rest.split(b"\0", 1)
                body = name + b"\0" + rewrite(query) + b"\0" + params
            server.sendall(kind + struct.pack("!i", len(body) + 4) + body)
    except (EOFError, OSError):
        pass
    finally:
        for s in (client, server):
            try: s.shutdown(socket.SHUT_RDWR)
            except OSError: pass

def upper_names(body):
    """RowDescription: each field's name in upper case where it is all lower case."""
    (count,) = struct.unpack("!h", body[:2])
    out, pos = [body[:2]], 2
    for _ in range(count):
        end = body.index(b"\0", pos)
        name = body[pos:end]
        out.append((name.upper() if name == name.lower() else name) + body[end:end + 19])
        pos = end + 19
    return b"".join(out)

def server_to_client(server, client):
    """Relays whole chunks; only RowDescription messages are rebuilt."""
    buf = b""
    try:
        while True:
            data = server.recv(65536)
            if not data:
                break
            buf += data
            out, pos = [], 0
            while len(buf) - pos >= 5:
                (length,) = struct.unpack("!i", buf[pos + 1:pos + 5])
                if len(buf) - pos < length + 1:
                    break
                if buf[pos:pos + 1] == b"T":
                    body = upper_names(buf[pos + 5:pos + 1 + length])
                    out.append(b"T" + struct.pack("!i", len(body) + 4) + body)
                else:
                    out.append(buf[pos:pos + 1 + length])
                pos += 1 + length
            buf = buf[pos:]
            client.sendall(b"".join(out))
    except OSError:
        pass

def main():
    listen_port, server_port = int(sys.argv[1]), int(sys.argv[2])
    lsock = socket.socket()
    lsock.setsockopt(socket.SOL_SOCKET, socket.SO_REUSEADDR, 1)
    lsock.bind(("127.0.0.1", listen_port))
    lsock.listen(64)
    while True:
        client, _ = lsock.accept()
        server = socket.create_connection(("127.0.0.1", server_port))
        for sock in (client, server):
            sock.setsockopt(socket.IPPROTO_TCP, socket.TCP_NODELAY, 1)
        threading.Thread(target=client_to_server, args=(client, server), daemon=True).start()
        threading.Thread(target=server_to_client, args=(server, client), daemon=True).start()

if __name__ == "__main__":
    main()
