#!/usr/bin/env bash
# Starts the program with its stand-ins: the SQL Server stand-in (stubs/sqlserver, 127.0.0.1,14330,
# login sa, password Haslo123, company database Firma created when missing) and Debian's aiosmtpd
# on 127.0.0.1:2525, which keeps each mail in the Maildir .run/mail. Arguments go to the program
# (/ZK, /FS).
set -e
cd "$(dirname "$0")"
export LANG=pl_PL.UTF-8
dotnet build -nologo -v q stubs/sqlserver >/dev/null
dotnet build -nologo -v q src >/dev/null
mkdir -p .run/sql .run/mail/tmp .run/mail/new .run/mail/cur
stub=stubs/sqlserver/bin/Debug/net48/SqlServerStub.exe
mono "$stub" --create Firma .run/sql >/dev/null
if ! (exec 3<>/dev/tcp/127.0.0.1/14330) 2>/dev/null; then
  nohup mono "$stub" 14330 sa Haslo123 .run/sql >.run/sqlserver.log 2>&1 &
fi
if ! (exec 3<>/dev/tcp/127.0.0.1/2525) 2>/dev/null; then
  nohup /usr/bin/python3 -m aiosmtpd -n -l 127.0.0.1:2525 -c aiosmtpd.handlers.Mailbox .run/mail >.run/smtp.log 2>&1 &
fi
for i in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/14330) 2>/dev/null && (exec 3<>/dev/tcp/127.0.0.1/2525) 2>/dev/null && break; sleep 0.2; done
exec mono src/bin/Debug/net48/PotwierdzanieZamowienGT.exe "$@"
