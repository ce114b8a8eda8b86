#!/usr/bin/env bash
# Starts OBTELIN under Mono on the sample company: builds if needed, copies the sample company
# data file into a writable folder (run/ or $OBTELIN_RUN), starts the local site stand-ins and
# runs the program (inside xvfb-run when there is no display). Extra arguments go to the program.
set -u
cd "$(dirname "$0")"
# US English, the culture of the program's users: Mono has it without a system locale, of which
# bash warns when there is none.
export LC_ALL=en_US.UTF-8 MONO_IOMAP=all 2>/dev/null
# Mono has no browser engine here: webkit makes Mono.WebBrowser load the stand-in mono-webkit.dll beside the program (stubs/WebBrowser).
export MONO_BROWSER_ENGINE=webkit
RUN="${OBTELIN_RUN:-$PWD/run}"
BIN=001_CALTATECOBTELIN/src/bin/Debug/net48
if [ ! -f "$BIN/OBTELIN.exe" ] || [ ! -f stubs/WebSites/bin/Debug/net48/CALTATEC.WebSites.exe ]; then
  dotnet build OBTELIN.sln -nologo -v q || exit 1
fi
cp stubs/Updater/*/bin/Debug/net48/CALTATEC.{Updater,UpdateMonitor}.exe "$BIN/" 2>/dev/null
mkdir -p "$RUN/updates"
[ -f "$RUN/QBStubCompany.xml" ] || cp stubs/QuickBooks/QBStubCompany.xml "$RUN/"
export QBSTUB_COMPANY_FILE="$RUN/QBStubCompany.xml" QBSTUB_LENIENT_MACROS=1
mono stubs/WebSites/bin/Debug/net48/CALTATEC.WebSites.exe "$RUN/updates" "$PWD/stubs/WebSites/HelpPages" > "$RUN/websites.log" 2>&1 &
SITES=$!
trap 'kill $SITES 2>/dev/null' EXIT
if [ -z "${DISPLAY:-}" ]; then
  xvfb-run -a -s "-screen 0 1280x1024x24" mono "$BIN/OBTELIN.exe" "$@"
else
  mono "$BIN/OBTELIN.exe" "$@"
fi
