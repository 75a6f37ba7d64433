#!/usr/bin/env python3
"""Stand-in for the update server: serves the folder given on 127.0.0.1 as an HTTP proxy would, so
the launcher, with http_proxy pointing here, gets http://updates.example/autoUpdate/eo.version from
FOLDER/autoUpdate/eo.version. Usage: server.py FOLDER; prints the free port it takes, then the
path of each request."""
import functools, http.server, sys, urllib.parse


class Handler(http.server.SimpleHTTPRequestHandler):
    def translate_path(self, path):
        return super().translate_path(urllib.parse.urlsplit(path).path)

    def do_GET(self):
        print(urllib.parse.urlsplit(self.path).path, flush=True)
        super().do_GET()

    def log_message(self, *args):
        pass


server = http.server.ThreadingHTTPServer(("127.0.0.1", 0), functools.partial(Handler, directory=sys.argv[1]))
print(server.server_address[1], flush=True)
server.serve_forever()
