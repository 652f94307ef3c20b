#!/usr/bin/env bash
# Installs what the build needs, builds the native stand-ins in stubs/ and the solution into bin/,
# then runs the tests under Mono and Xvfb. Last line: "N passed, N failed".
set -euo pipefail
cd "$(dirname "$0")"
root=$(pwd)

need=()
command -v mono >/dev/null || need+=(mono-complete)
command -v xvfb-run >/dev/null || need+=(xvfb)
command -v xauth >/dev/null || need+=(xauth)
command -v gcc >/dev/null || need+=(gcc)
command -v python3 >/dev/null || need+=(python3)
command -v openssl >/dev/null || need+=(openssl)
if [ ${#need[@]} -gt 0 ]; then
  export DEBIAN_FRONTEND=noninteractive
  apt-get update -q >/dev/null
  apt-get install -y -q "${need[@]}" >/dev/null
fi

# Native stand-ins: every stubs/native/<name>/ folder of C files becomes bin/native/lib<name>.so
mkdir -p bin/native
for dir in stubs/native/*/; do
  [ -d "$dir" ] || continue
  name=$(basename "$dir")
  gcc -shared -fPIC -O2 -Wall -Wno-unused -o "bin/native/lib$name.so" "$dir"*.c -lm
done
ln -sf libcups.so bin/native/libcups.so.2
# the tool that writes a .blr result file from a text description (stubs/native/bdata2/mkblr.c)
gcc -O2 -Wall -Wno-unused -DBDATA2_MKBLR -o bin/native/mkblr stubs/native/bdata2/*.c -lm

dotnet build Solrato.sln -nologo -v:q -clp:ErrorsOnly

# SQL Server stand-in: a certificate for 127.0.0.1 that Mono trusts (the connection strings say Encrypt=True); run.sh
# adds it to the user's trust store. A subject of its own per build keeps its store file apart from another build's.
[ -f bin/sqlserver.pem ] || { openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=127.0.0.1/O=Solrato SQL Server stand-in $(date +%s%N)" -addext "subjectAltName=IP:127.0.0.1" -keyout bin/sqlserver.key -out bin/sqlserver.crt 2>/dev/null && cat bin/sqlserver.crt bin/sqlserver.key > bin/sqlserver.pem; }

bash run.sh --config >/dev/null
# the default report store that the programs print with
mkdir -p bin/AppData
bash run.sh --exec mono bin/ReportStore.exe src/Solrato.Windows.Forms.ReportControl/AppData/Default.txt bin/AppData/Default.brp
runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48 2>/dev/null || true)
[ -n "$runner" ] || { dotnet restore tests/Solrato.Tests.vbproj -nologo -v:q >/dev/null; runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48; }
set +e
timeout 1200 bash run.sh --exec mono "$runner/xunit.console.exe" bin/Solrato.Tests.dll -noshadow -parallel none -noappdomain -verbose > bin/tests.log 2>&1
status=$?
set -e
grep -vE '^\s*$' bin/tests.log | tail -40
line=$(grep -E 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+' bin/tests.log | tail -1 || true)
total=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$line"); failed=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$line"); errors=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$line"); skipped=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$line")
if [ -z "$line" ]; then echo "0 passed, 1 failed"; exit 1; fi
failed=$((failed + errors))
echo "$((total - failed - skipped)) passed, $failed failed"
[ "$status" -eq 0 ] && [ "$failed" -eq 0 ]
