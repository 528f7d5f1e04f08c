#!/usr/bin/python3
"""Stand-in for the FTP servers the programs upload to (Webres, the Global channel, the web
booking exchange): a local FTP server on 127.0.0.1 only, built on Debian's python3-pyftpdlib.
Any user name and password log in; every session works in ROOT (sub-folders such as DataUpload
must exist there). Each file received is kept in ROOT and recorded as one line on standard output
and, with --log FILE, appended to that file.

    /usr/bin/python3 ftpserver.py ROOT [--port 2121] [--log FILE]
"""
import argparse
import os
import time

from pyftpdlib.authorizers import AuthenticationFailed, DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer


class AnyUser(DummyAuthorizer):
    """Lets every login in, with full rights on the one served folder."""

    def __init__(self, root):
        super().__init__()
        self.root = root

    def validate_authentication(self, username, password, handler):
        if not username:
            raise AuthenticationFailed("no user name")

    def has_user(self, username):
        return True

    def get_home_dir(self, username):
        return self.root

    def has_perm(self, username, perm, path=None):
        return True

    def get_perms(self, username):
        return "elradfmwMT"

    def get_msg_login(self, username):
        return "Login successful."

    def get_msg_quit(self, username):
        return "Goodbye."


def main():
    parser = argparse.ArgumentParser(description=__doc__.splitlines()[0])
    parser.add_argument("root")
    parser.add_argument("--port", type=int, default=2121)
    parser.add_argument("--log")
    args = parser.parse_args()
    root = os.path.abspath(args.root)
    os.makedirs(root, exist_ok=True)

    class Handler(FTPHandler):
        def on_file_received(self, file):
            line = "%s STOR user=%s file=%s bytes=%d" % (
                time.strftime("%Y-%m-%d %H:%M:%S"), self.username,
                os.path.relpath(file, root), os.path.getsize(file))
            print(line, flush=True)
            if args.log:
                with open(args.log, "a", encoding="utf-8") as log:
                    log.write(line + "\n")

    Handler.authorizer = AnyUser(root)
    server = FTPServer(("127.0.0.1", args.port), Handler)
    print("FTP stand-in on 127.0.0.1:%d, folder %s" % (args.port, root), flush=True)
    server.serve_forever()


if __name__ == "__main__":
    main()
