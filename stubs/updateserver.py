#!/usr/bin/python3
"""Stand-in for the vendor's update and licence server that LohnEx asks at every start and from the
menu Updates (LohnExHelpers.VB: AutoUpdate, fktUpdPermission, fktPermission).

- FTP (port 21, pyftpdlib from Debian's python3-pyftpdlib): serves the folder given as argument
  (default: stubs/update beside this file), e.g. LohnEx/redir.dat, LohnEx/update.dat and
  LohnEx/AutoUpdate.exe; any login is taken, the files can only be read.
- HTTP (port 80): the licence checks validateLEUpdate.php and validateLERun.php always refuse.
- The host name the program names, updates.vendor.example, is pointed at this machine by an entry
  in /etc/hosts that this script adds when it is missing.

Usage (as root): /usr/bin/python3 stubs/updateserver.py [folder]
"""
import os
import sys
import threading
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer

from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer

HOST = "updates.vendor.example"
REFUSAL = "Die Programmwartung ist abgelaufen."


class AnyLogin(DummyAuthorizer):
    """Takes every user name and password and gives read access to the served folder."""

    def __init__(self, root):
        super().__init__()
        self.root = root

    def validate_authentication(self, username, password, handler):
        pass

    def has_user(self, username):
        return True

    def get_home_dir(self, username):
        return self.root

    def has_perm(self, username, perm, path=None):
        return perm in "elr"

    def get_perms(self, username):
        return "elr"

    def get_msg_login(self, username):
        return "Login successful."

    def get_msg_quit(self, username):
        return "Goodbye."

    def impersonate_user(self, username, password):
        pass

    def terminate_impersonation(self, username):
        pass


class Licence(BaseHTTPRequestHandler):
    """The licence checks: answered with a refusal, never with the code 801 that grants a licence."""

    def do_POST(self):
        self.rfile.read(int(self.headers.get("Content-Length", 0)))
        if self.path in ("/scripts/validateLEUpdate.php", "/scripts/validateLERun.php"):
            body = REFUSAL.encode("utf-8")
            self.send_response(200)
        else:
            body = b"Not found"
            self.send_response(404)
        self.send_header("Content-Length", str(len(body)))
        self.end_headers()
        self.wfile.write(body)


def point_host_here():
    with open("/etc/hosts") as hosts:
        if any(HOST in line.split() for line in hosts):
            return
    with open("/etc/hosts", "a") as hosts:
        hosts.write("127.0.0.1 %s\n" % HOST)


def main():
    root = os.path.abspath(sys.argv[1] if len(sys.argv) > 1 else os.path.join(os.path.dirname(__file__), "update"))
    point_host_here()
    http = ThreadingHTTPServer(("127.0.0.1", 80), Licence)
    threading.Thread(target=http.serve_forever, daemon=True).start()
    FTPHandler.authorizer = AnyLogin(root)
    FTPHandler.passive_ports = range(60000, 60100)
    FTPServer(("127.0.0.1", 21), FTPHandler).serve_forever()


if __name__ == "__main__":
    main()
