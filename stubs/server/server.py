#!/usr/bin/env python3
"""Stand-in for the update server: serves the folder given on 127.0.0.1 as an HTTP proxy would, so
the launcher, with http_proxy pointing here, gets https://updates.example/autoUpdate/eo.version from
FOLDER/autoUpdate/eo.version. An https address comes through CONNECT and is answered over TLS with
stubs/server/tls/cert.pem and key.pem (made by make_data.py). Usage: server.py FOLDER; prints the free
port it takes, then the address of each request."""
import functools, http.server, os, ssl, sys, urllib.parse

tls = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
here = os.path.join(os.path.dirname(os.path.abspath(__file__)), "tls")
tls.load_cert_chain(os.path.join(here, "cert.pem"), os.path.join(here, "key.pem"))


class Handler(http.server.SimpleHTTPRequestHandler):
    tunnel = None  # the host that a CONNECT named; what follows on that connection is TLS

    def translate_path(self, path):
        return super().translate_path(urllib.parse.urlsplit(path).path)

    def do_CONNECT(self):
        self.send_response(200)
        self.end_headers()
        self.request = tls.wrap_socket(self.request, server_side=True)
        self.setup()
        self.tunnel, self.close_connection = self.path.split(":")[0], False

    def do_GET(self):
        print(self.path if self.tunnel is None else "https://" + self.tunnel + self.path, flush=True)
        super().do_GET()

    def log_message(self, *args):
        pass


server = http.server.ThreadingHTTPServer(("127.0.0.1", 0), functools.partial(Handler, directory=sys.argv[1]))
print(server.server_address[1], flush=True)
server.serve_forever()
