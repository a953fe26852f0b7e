#!/usr/bin/python3
"""Stand-in for the upload FTP server, for tests and tries on this machine only.

Usage: stubs/ftpserver.py PORT FOLDER
Serves FOLDER on 127.0.0.1:PORT to the account that frmMain.ftp() logs in with.
"""
import sys

from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer


class Handler(FTPHandler):
    # Mono's FtpWebRequest asks SIZE without TYPE I first; answer it in either mode.
    def ftp_SIZE(self, path):
        mode, self._current_type = self._current_type, 'i'
        try:
            return super().ftp_SIZE(path)
        finally:
            self._current_type = mode


port, folder = int(sys.argv[1]), sys.argv[2]
Handler.authorizer = DummyAuthorizer()
Handler.authorizer.add_user('YOUR_FTP_USERNAME', 'YOUR_FTP_PASSWORD', folder, perm='elradfmw')
FTPServer(('127.0.0.1', port), Handler).serve_forever()
