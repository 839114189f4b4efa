#!/bin/bash
# Stand-ins: smtp4dev for mail.mailer.example:587 (mails in .tools/smtp4dev.log), Xvfb :99 for the desktop.
set -e
cd "$(dirname "$0")/.."
command -v mono cert-sync Xvfb >/dev/null || { apt-get update -qq; DEBIAN_FRONTEND=noninteractive \
  apt-get install -y -qq mono-runtime libmono-system-windows-forms4.0-cil ca-certificates-mono xvfb >/dev/null; }
grep -q ' mail\.mailer\.example$' /etc/hosts || echo '127.0.0.1 mail.mailer.example' >>/etc/hosts
dotnet tool update Rnwood.Smtp4dev --version 3.15.0 --tool-path .tools
OPENSSL_CONF=$PWD/stubs/openssl.cnf .tools/smtp4dev --hostname=mail.mailer.example --smtpport=587 \
  --tlsmode=StartTls --delivertostdout='*' --db= >.tools/smtp4dev.log 2>&1 &
echo $! >.tools/pids
Xvfb :99 2>/dev/null &
echo $! >>.tools/pids
for i in {1..60}; do (exec 3<>/dev/tcp/127.0.0.1/587) 2>/dev/null && break; sleep 1; done
openssl x509 -inform der -in ~/.config/smtp4dev/selfsigned-certificate.cer -out .tools/smtp4dev.pem
cert-sync --user .tools/smtp4dev.pem >/dev/null
