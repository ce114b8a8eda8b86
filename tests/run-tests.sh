#!/usr/bin/env bash
# Builds the solution and runs the xunit tests under Mono (and Xvfb when there is no display).
# Tests run in the runner's own AppDomain (-noappdomain), where Assembly.GetEntryAssembly is set as the program expects (ErrorDialog reads it).
# Extra arguments go to xunit.console (e.g. -class Namespace.Class). Prints "N passed, N failed, N skipped"; exits non-zero when the build or a test fails.
set -u
cd "$(dirname "$0")/.."
# US English, the culture of the program's users: Mono has it without a system locale, of which
# bash warns when there is none.
export LC_ALL=en_US.UTF-8 MONO_IOMAP=all 2>/dev/null
# Mono has no browser engine here: webkit makes Mono.WebBrowser load the stand-in mono-webkit.dll beside the program (stubs/WebBrowser).
export MONO_BROWSER_ENGINE=webkit
dotnet build OBTELIN.sln -c Debug -nologo -v q || { echo "0 passed, 1 failed"; exit 1; }
PKGS="${NUGET_PACKAGES:-$(dotnet nuget locals global-packages --list | sed -n 's/^global-packages: *//p')}"
XUNIT="${PKGS%/}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
mkdir -p TestResults; rm -f TestResults/xunit.xml
RUN=(mono "$XUNIT" tests/bin/Debug/net48/CALTATEC.OBTELIN.Tests.dll -nologo -noColor -noshadow -noappdomain -parallel none -xml TestResults/xunit.xml "$@")
RUN=(xvfb-run -a -s "-screen 0 1280x1024x24" "${RUN[@]}")
timeout 1200 "${RUN[@]}"
rc=$?
# Mono's libgdiplus can abort the process while freeing fonts; a run that crashed (no result
# file) is run once more.
if [ ! -f TestResults/xunit.xml ]; then timeout 1200 "${RUN[@]}"; rc=$?; fi
if [ -f TestResults/xunit.xml ]; then
  grep -o '<assembly [^>]*>' TestResults/xunit.xml |
  awk '{ for (i=1;i<=NF;i++) { split($i,kv,"="); gsub(/"/,"",kv[2]); v[kv[1]]+=kv[2] } }
       END { printf "%d passed, %d failed, %d skipped\n", v["passed"], v["failed"]+v["errors"], v["skipped"] }'
else
  echo "0 passed, 1 failed"; [ $rc -eq 0 ] && rc=1
fi
exit $rc
