#!/usr/bin/env python3
# Stand-in for the update server (a host that cannot be had here): serves the files of FOLDER
# (version.ini, version_info.txt, the installer) over HTTP on 127.0.0.1.
# Usage: serve.py FOLDER [PORT]; without PORT (or 0) a free port is taken. The first line
# printed is the base address to put in GameEngine.exe.config as UpdateServer. When stdin is a
# pipe (a program started it), the server stops once that pipe closes.
import functools, http.server, os, stat, sys, threading

folder = sys.argv[1]
port = int(sys.argv[2]) if len(sys.argv) > 2 else 0
handler = functools.partial(http.server.SimpleHTTPRequestHandler, directory=folder)
server = http.server.ThreadingHTTPServer(("127.0.0.1", port), handler)
print("http://127.0.0.1:%d/" % server.server_address[1], flush=True)
if stat.S_ISFIFO(os.fstat(0).st_mode):
    threading.Thread(target=server.serve_forever, daemon=True).start()
    sys.stdin.read()
else:
    server.serve_forever()
