#!/usr/bin/env bash
# Starts one of the programs under Mono: bash run.sh x100|s200|kinsummary|helpnavigator|logon [args]
# (Xvfb when no DISPLAY is set). "--config" only writes bin/mono.config; "--exec CMD ..." runs CMD in the same setting.
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
bin="$root/bin"

# Native stand-in (stubs/native/<folder>) for each Windows DLL name the code declares; a later dllmap line wins.
natives=(
  "kernel32 kernel32" "kernel32.dll kernel32" "user32 user32" "user32.dll user32" "gdi32 gdi32" "gdi32.dll gdi32"
  "winspool.drv winspool" "comdlg32.dll comdlg32" "msvcrt.dll msvcrt" "msvcrt msvcrt"
  "Bvbutl.DLL bvbutl" "SolraTo1.DLL solrato1" "BData2.DLL bdata2" "Bmath2.DLL bmath2" "BChart5.ocx bchart5"
  "advapi32.dll advapi32"
)
mkdir -p "$bin"
# bin/ belongs to the user who built: another user starts with the config written there.
[ ! -w "$bin" ] || {
  echo "<configuration>"
  sed -e '/<\/\?configuration>/d' /etc/mono/config
  for n in "${natives[@]}"; do
    read -r dll lib <<<"$n"
    [ -f "$bin/native/lib$lib.so" ] && echo "	<dllmap dll=\"i:$dll\" target=\"$bin/native/lib$lib.so\" os=\"!windows\"/>"
  done
  echo "</configuration>"
} > "$bin/mono.config"
export MONO_CONFIG="$bin/mono.config" MONO_IOMAP=all
# Mono trusts certificates per user (~/.config/.mono): the SQL Server stand-in's (bin/sqlserver.crt, made by build.sh)
# joins the starting user's store where it is missing. Only then: given nothing new, cert-sync drops what its list lacks.
crt="$bin/sqlserver.crt"
[ ! -f "$crt" ] || [ -f "${XDG_CONFIG_HOME:-$HOME/.config}/.mono/new-certs/Trust/$(openssl x509 -subject_hash -noout -in "$crt").0" ] ||
  cert-sync --quiet --user "$crt" >/dev/null
# Mono's WebBrowser (Help Navigator) draws pages with the plain page renderer bin/mono-webkit.dll (stubs/MonoWebKit).
export MONO_BROWSER_ENGINE=webkit
# The registry of these programs is kept beside them; as an installer would, it names the program folder,
# where the S200 program finds Kinetics Summary.
export MONO_REGISTRY_PATH="$bin/registry"
reg="$MONO_REGISTRY_PATH/LocalMachine/software/solrato/solrato s200 evaluation software"
[ -f "$reg/values.xml" ] || { mkdir -p "$reg"; echo "<values><value name=\"Path\" type=\"string\">$bin/</value></values>" > "$reg/values.xml"; }
# System.Drawing's printing loads libcups.so.2 by its own config: the printer stand-in is found first here.
export LD_LIBRARY_PATH="$bin/native${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"

# The X100 programs keep their projects in the SQL Server stand-in (stubs/SqlServer/sqlserver.py): started in the
# background unless something listens on its port already ($SOLRATO_SQL_PORT, else 14330 as in bin/connections.config).
# The program copies bin/connections.config into CommonApplicationData (/usr/share under Mono) on first use.
start_sqlserver() {
  local port=${SOLRATO_SQL_PORT:-14330}
  mkdir -p "/usr/share/Solrato/Solrato X100" 2>/dev/null || true
  (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && return 0
  mkdir -p "$bin/AppData"
  nohup python3 "$root/stubs/SqlServer/sqlserver.py" --port "$port" >>"$bin/AppData/sqlserver.log" 2>&1 &
  for _ in $(seq 50); do (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && return 0; sleep 0.1; done
  echo "the SQL Server stand-in did not start (see $bin/AppData/sqlserver.log)" >&2
}

case "${1:-}" in
  --config) exit 0 ;;
  --exec) shift; cmd=("$@") ;;
  x100) exe=Solrato.X100.Evaluation.exe; start_sqlserver ;;
  s200) exe=Solrato.S200.Evaluation.Main.exe ;;
  kinsummary) exe=Solrato.S200.KinSummary.exe ;;
  helpnavigator) exe=Solrato.X100.HelpNavigator.exe ;;
  logon) exe=Logon.exe; start_sqlserver ;;
  *) echo "usage: bash run.sh x100|s200|kinsummary|helpnavigator|logon [args]" >&2; exit 2 ;;
esac
if [ -z "${cmd+x}" ]; then
  [ -f "$bin/$exe" ] || { echo "$1 is not in the build yet ($exe missing; run bash build.sh)" >&2; exit 1; }
  shift
  cmd=(mono "$bin/$exe" "$@")
  cd "$bin"
fi
if [ -z "${DISPLAY:-}" ]; then
  exec xvfb-run -a -s "-screen 0 1280x1024x24" "${cmd[@]}"
fi
exec "${cmd[@]}"
