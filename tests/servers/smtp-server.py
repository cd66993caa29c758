#!/usr/bin/python3
"""SMTP server for UpdateManager's tests: STARTTLS, any AUTH LOGIN/PLAIN accepted,
each message stored as MAILDIR/<n>.eml. Usage: smtp-server.py CERT KEY MAILDIR [PORT]"""
import asyncio, os, re, ssl, sys, warnings
from aiosmtpd.smtp import SMTP, AuthResult

warnings.filterwarnings("ignore")  # ssl warns that TLS 1.0 is deprecated
CERT, KEY, MAILDIR = sys.argv[1:4]
PORT = int(sys.argv[4]) if len(sys.argv) > 4 else 587


def drop_dsn(arg):
    # A real server takes DSN parameters (NOTIFY=, RET=, ...); aiosmtpd refuses them.
    return re.sub(r'\s+(NOTIFY|ORCPT|RET|ENVID)=\S+', '', arg, flags=re.I) if arg else arg


class Server(SMTP):
    # Mono's SmtpClient sends an HTML body as one line; a real server (postfix) takes long lines.
    line_length_limit = 1 << 20

    async def smtp_MAIL(self, arg):
        await super().smtp_MAIL(drop_dsn(arg))

    async def smtp_RCPT(self, arg):
        await super().smtp_RCPT(drop_dsn(arg))


def accept_any(server, session, envelope, mechanism, auth_data):
    return AuthResult(success=True, auth_data=auth_data)


class Store:
    async def handle_DATA(self, server, session, envelope):
        login = getattr(session.auth_data, 'login', b'') or b''
        head = 'X-Envelope-From: %s\r\nX-Envelope-To: %s\r\nX-Auth-Login: %s\r\n' % (
            envelope.mail_from, ', '.join(envelope.rcpt_tos), login.decode(errors='replace'))
        nums = [int(f[:-4]) for f in os.listdir(MAILDIR) if re.fullmatch(r'\d+\.eml', f)]
        name = os.path.join(MAILDIR, '%d.eml' % (max(nums, default=0) + 1))
        with open(name + '.tmp', 'wb') as f:
            f.write(head.encode() + envelope.original_content)
        os.rename(name + '.tmp', name)
        return '250 OK stored'


ctx = ssl.create_default_context(ssl.Purpose.CLIENT_AUTH)
ctx.load_cert_chain(CERT, KEY)
# Mono's SmtpClient offers TLS 1.0 only (whatever ServicePointManager says), so allow it here.
ctx.minimum_version = ssl.TLSVersion.TLSv1
ctx.set_ciphers('DEFAULT:@SECLEVEL=0')
loop = asyncio.new_event_loop()
asyncio.set_event_loop(loop)
loop.run_until_complete(loop.create_server(
    lambda: Server(Store(), hostname='mail.vendor.example', tls_context=ctx,
                   require_starttls=True, authenticator=accept_any, auth_require_tls=True),
    '127.0.0.1', PORT))
loop.run_forever()
