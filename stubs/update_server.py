#!/usr/bin/env python3
"""Stand-in for the product's update web site (www.../bin/versional.php and its download files).

Usage: update_server.py PORT FOLDER CYNODEX_VERSION UPDATER_VERSION
  Serves on 127.0.0.1:PORT (0 = any free port; the first line printed names it):
  /bin/versional.php?atom=V  the version page the program reads: between the first two "*",
                             items "Name@Value" joined by "#", computed from the real files
                             (UserCount counts the version checks served so far);
  /bin/Cynodex.exe, /bin/SoftwareUpdater.exe  the files themselves, from FOLDER.
It also answers requests in proxy form ("GET http://host/path"), so with http_proxy pointing
here the download locations "www.localhost:PORT/bin/..." reach this server without DNS when
fetched over plain HTTP (the program fetches them over HTTPS, which this stand-in does not
serve); it never forwards anything: any other path is 404.
"""
import os
import sys
import threading
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import urlsplit

FILES = ("Cynodex.exe", "SoftwareUpdater.exe")


class Handler(BaseHTTPRequestHandler):
    server_version = "UpdateStandIn/1.0"

    def do_GET(self, head=False):
        url = urlsplit(self.path)           # works for "/p?q" and "http://host/p?q" alike
        srv = self.server
        if url.path == "/bin/versional.php":
            with srv.lock:                  # each check is one more user served
                srv.users += 1
                users = srv.users
            body = self.version_page(users).encode("ascii")
            ctype = "text/html; charset=us-ascii"
        elif url.path.startswith("/bin/") and url.path[5:] in FILES:
            with open(os.path.join(srv.folder, url.path[5:]), "rb") as f:
                body = f.read()
            ctype = "application/octet-stream"
        else:
            self.send_error(404, "Not served here")
            return
        self.send_response(200)
        self.send_header("Content-Type", ctype)
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        if not head:
            self.wfile.write(body)

    def do_HEAD(self):
        self.do_GET(head=True)

    def version_page(self, users):
        srv = self.server
        host, port = srv.server_address[:2]
        where = "www.localhost:%d/bin/" % port     # must match the program's Like "www.?*"
        size = lambda name: os.path.getsize(os.path.join(srv.folder, name))
        items = [("Latest", srv.versions[0]),
                 ("LatestLocation", where + FILES[0]),
                 ("LatestFileSize", size(FILES[0])),
                 ("LatestUpdater", srv.versions[1]),
                 ("LatestUpdaterLocation", where + FILES[1]),
                 ("LatestUpdaterFileSize", size(FILES[1])),
                 ("DynamicFTP", host),             # the address this server answers on
                 ("UserCount", users)]             # version-page requests served so far
        return "<html><body>*%s*</body></html>" % "#".join("%s@%s" % i for i in items)


def main(argv):
    if len(argv) != 5:
        sys.exit(__doc__)
    port, folder, versions = int(argv[1]), argv[2], argv[3:5]
    for name in FILES:
        if not os.path.isfile(os.path.join(folder, name)):
            sys.exit("missing %s in %s" % (name, folder))
    srv = ThreadingHTTPServer(("127.0.0.1", port), Handler)
    srv.folder, srv.versions = os.path.abspath(folder), versions
    srv.users, srv.lock = 0, threading.Lock()
    print("serving on http://127.0.0.1:%d/" % srv.server_address[1], flush=True)
    try:
        srv.serve_forever()
    except KeyboardInterrupt:
        pass


if __name__ == "__main__":
    main(sys.argv)
