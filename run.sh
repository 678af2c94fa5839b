#!/usr/bin/env bash
# Builds PageScraperForm and the two stand-ins in stubs/ (browser engine and web site), starts the site on
# 127.0.0.1 and runs the program against it, or with "test" runs the tests.
set -euo pipefail
cd "$(dirname "$0")"
port=${SITE_PORT:-8123}
dotnet build stubs/site
dotnet build src
dotnet build stubs/mono-webkit -o src/bin/Debug/net48
dotnet build tests
export MONO_BROWSER_ENGINE=webkit http_proxy=http://127.0.0.1:$port SITE_LOG=$PWD/site.log
mono stubs/site/bin/Debug/net48/site.exe "$port" > site.log &
trap 'kill $!' EXIT
display=$([ -n "${DISPLAY-}" ] || echo xvfb-run -a)
if [ "${1-}" = test ]; then $display dotnet test --no-build tests; else $display mono src/bin/Debug/net48/PageScraperForm.exe; fi
