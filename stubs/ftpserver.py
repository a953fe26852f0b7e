#!/usr/bin/python3
"""Stand-in for the upload FTP server, for tests and tries on this machine only.

Usage: stubs/ftpserver.py PORT FOLDER
Serves FOLDER on 127.0.0.1:PORT over explicit TLS to the account that frmMain.ftp() logs in with.
Its certificate, made anew at each start for localhost, is written to FOLDER.pem for the client to trust.
"""
import os
import sys

from OpenSSL import SSL, crypto
from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import TLS_FTPHandler
from pyftpdlib.servers import FTPServer


class Handler(TLS_FTPHandler):
    tls_control_required = tls_data_required = True

    # Mono's FtpWebRequest asks SIZE without TYPE I first; answer it in either mode.
    def ftp_SIZE(self, path):
        mode, self._current_type = self._current_type, 'i'
        try:
            return super().ftp_SIZE(path)
        finally:
            self._current_type = mode


port, folder = int(sys.argv[1]), sys.argv[2]
key = crypto.PKey()
key.generate_key(crypto.TYPE_RSA, 2048)
cert = crypto.X509()
cert.set_version(2)
cert.get_subject().CN = 'localhost'
cert.get_subject().O = 'stand-in ' + os.urandom(4).hex()  # a new name, so cert-sync keeps the new one
cert.add_extensions([crypto.X509Extension(b'subjectAltName', False, b'DNS:localhost')])
cert.set_serial_number(1)
cert.gmtime_adj_notBefore(-3600)
cert.gmtime_adj_notAfter(86400)
cert.set_issuer(cert.get_subject())
cert.set_pubkey(key)
cert.sign(key, 'sha256')
with open(folder.rstrip('/') + '.pem', 'wb') as f:
    f.write(crypto.dump_certificate(crypto.FILETYPE_PEM, cert))
Handler.ssl_context = SSL.Context(SSL.TLS_METHOD)
Handler.ssl_context.use_certificate(cert)
Handler.ssl_context.use_privatekey(key)
Handler.authorizer = DummyAuthorizer()
Handler.authorizer.add_user('YOUR_FTP_USERNAME', 'YOUR_FTP_PASSWORD', folder, perm='elradfmw')
FTPServer(('127.0.0.1', port), Handler).serve_forever()
