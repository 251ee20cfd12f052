#!/bin/bash
# Builds, deploys, starts and tests the tree.  Usage: bash run.sh install|build|start|serve|stop|test|outlook
# OUT (default ./out) and PORT_BASE (default 8080) let several copies run side by side:
# IMRS site PORT_BASE, NetShell site +1, FastCGI +2 and +3, gateway stand-in +4, mail sink +5.
set -e
cd "$(dirname "$0")"
ROOT=$(pwd)
export OUT=${OUT:-$ROOT/out}
PORT_BASE=${PORT_BASE:-8080}
P_IMRS=$PORT_BASE; P_NETSHELL=$((PORT_BASE + 1)); P_FCGI1=$((PORT_BASE + 2)); P_FCGI2=$((PORT_BASE + 3))
P_GATEWAY=$((PORT_BASE + 4)); P_MAIL=$((PORT_BASE + 5))
export IMRS_URL=http://127.0.0.1:$P_IMRS/ NETSHELL_URL=http://127.0.0.1:$P_NETSHELL/ MAIL_LOG=$OUT/log/mail.log GATEWAY_DATA=$OUT/gateway
export MONO_IOMAP=all

install() {
  local packages="mono-complete mono-fastcgi-server4 nginx-light xvfb fonts-crosextra-carlito curl"
  if ! dpkg -s $packages >/dev/null 2>&1; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y $packages
  fi
  command install -m 755 tools/vbnc /usr/local/bin/vbnc
  mkdir -p "/Welranix Software/EasySMS Outlook"
  cp -f EasySMS/install/* "/Welranix Software/EasySMS Outlook/" 2>/dev/null || true
}

# deploy SITE PART... : markup of each part's src/ and the bin/ of each part's build into out/SITE
deploy() {
  local site=$OUT/$1; shift
  mkdir -p "$site/bin"
  for part in "$@"; do
    find "$part" -maxdepth 1 -type f \( -iname '*.aspx' -o -iname '*.master' -o -iname '*.asax' -o -iname '*.asmx' -o -iname '*.gif' -o -iname '*.png' -o -iname '*.css' \) -exec cp -f {} "$site/" \;
    if [ -f "$part/web.config" ] && [ ! -f "$site/web.config" ]; then
      sed -e "s/127.0.0.1:8084/127.0.0.1:$P_GATEWAY/g" -e "s/port=\"8085\"/port=\"$P_MAIL\"/g" "$part/web.config" >"$site/web.config"
    fi
    [ -d "$part/bin/Debug" ] && cp -f "$part"/bin/Debug/*.dll "$part"/bin/Debug/*.exe "$site/bin/" 2>/dev/null || true
  done
  return 0
}

build() {
  dotnet build all.slnx -nologo -v q -clp:ErrorsOnly
  deploy_all
}

deploy_all() {
  deploy imrs imrs_site/src imrs_site_master/src netshell_manager/src
  deploy netshell netshell_site/src netshell_site_master/src netshell_manager/src
  rm -f "$OUT/netshell/service-api.asmx"
}

start() {
  stop
  mkdir -p "$OUT/log" "$OUT/gateway"
  (cd "$OUT/gateway" && exec mono "$ROOT/stubs/gateway/bin/Debug/gateway.exe" $P_GATEWAY >"$OUT/log/gateway.log" 2>&1) & echo $! >>"$OUT/pids"
  python3 -u -m smtpd -n -c DebuggingServer 127.0.0.1:$P_MAIL >"$OUT/log/mail.log" 2>&1 & echo $! >>"$OUT/pids"
  fastcgi-mono-server4 /applications=/:"$OUT/imrs" /socket=tcp:127.0.0.1:$P_FCGI1 >"$OUT/log/imrs.log" 2>&1 & echo $! >>"$OUT/pids"
  fastcgi-mono-server4 /applications=/:"$OUT/netshell" /socket=tcp:127.0.0.1:$P_FCGI2 >"$OUT/log/netshell.log" 2>&1 & echo $! >>"$OUT/pids"
  sed -e "s#@OUT@#$OUT#g" -e "s/@IMRS@/$P_IMRS/" -e "s/@NETSHELL@/$P_NETSHELL/" -e "s/@FCGI1@/$P_FCGI1/" -e "s/@FCGI2@/$P_FCGI2/" tools/nginx.conf >"$OUT/nginx.conf"
  nginx -c "$OUT/nginx.conf"
  for port in $P_IMRS $P_NETSHELL; do
    for i in $(seq 1 60); do curl -s -o /dev/null "http://127.0.0.1:$port/login.aspx" && break; sleep 2; done
  done
  echo "IMRS admin site: $IMRS_URL   NetShell manager site: $NETSHELL_URL"
}

stop() {
  [ -f "$OUT/nginx.pid" ] && nginx -c "$OUT/nginx.conf" -s stop 2>/dev/null || true
  if [ -f "$OUT/pids" ]; then
    for pid in $(cat "$OUT/pids"); do pkill -P "$pid" 2>/dev/null || true; kill "$pid" 2>/dev/null || true; done
    rm -f "$OUT/pids"
    sleep 1
  fi
}

run_tests() {
  rm -rf "$OUT"
  build
  start
  if [ -z "${DISPLAY:-}" ]; then
    Xvfb :99 -noreset -screen 0 1280x1024x24 >"$OUT/log/xvfb.log" 2>&1 & echo $! >>"$OUT/pids"
    export DISPLAY=:99
    for i in $(seq 1 50); do [ -e /tmp/.X11-unix/X99 ] && break; sleep 0.2; done
  fi
  local rc=0
  timeout 1800 dotnet test all.slnx --no-build -nologo -m:1 >"$OUT/log/test.log" 2>&1 || rc=$?
  cat "$OUT/log/test.log"
  grep -o 'Failed: *[0-9]*, Passed: *[0-9]*' "$OUT/log/test.log" | tr -dc '0-9,\n' |
    awk -F, '{f += $1; p += $2} END {print p " passed, " f " failed"}'
  stop
  return $rc
}

outlook() {
  export DISPLAY=${DISPLAY:-:99}
  mono stubs/outlook-host/bin/Debug/OutlookHost.exe "$@"
}

case "${1:-}" in
  install) install ;;
  build) build ;;
  start) build; start ;;
  serve) deploy_all; start ;;
  stop) stop ;;
  test) run_tests ;;
  outlook) outlook "${@:2}" ;;
  *) echo "usage: bash run.sh install|build|start|serve|stop|test|outlook"; exit 2 ;;
esac
