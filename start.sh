#!/usr/bin/env bash
# Builds and starts the program under Mono, with the SMTP stand-in from stubs/ in place of the
# mail server: the stand-in writes each message it gets into mail/ and ends when the program does.
set -e
cd "$(dirname "$0")"
dotnet build WinFormsApp1 -v q -nologo
dotnet build stubs/SmtpStub -v q -nologo
mkdir -p "$HOME/Desktop" mail
dotnet stubs/SmtpStub/bin/Debug/net10.0/SmtpStub.dll mail 2525 &
trap "kill $!" EXIT
export MONO_IOMAP=all SMTP_SERVER=127.0.0.1 SMTP_PORT=2525
app=WinFormsApp1/bin/Debug/net48/WinFormsApp1.exe
if [ -n "${DISPLAY:-}" ]; then mono "$app"; else xvfb-run -a mono "$app"; fi
