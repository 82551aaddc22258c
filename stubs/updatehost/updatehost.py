#!/usr/bin/env python3
# Stand-in for X-Optimizer's update host (www.updatehost.example): an HTTP proxy on
# 127.0.0.1 that answers each request, such as GET http://www.updatehost.example/
# updates/xoptimizer/latestVersion.txt, with the file of that name in its own folder.
# It writes the port it listens on to the file "port" beside it.
import http.server, os, urllib.parse

here = os.path.dirname(os.path.abspath(__file__))


class Handler(http.server.SimpleHTTPRequestHandler):
    def translate_path(self, path):
        return os.path.join(here, os.path.basename(urllib.parse.urlsplit(path).path))


server = http.server.HTTPServer(("127.0.0.1", 0), Handler)
with open(os.path.join(here, "port"), "w") as port:
    port.write(str(server.server_port))
server.serve_forever()
