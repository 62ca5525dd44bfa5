#!/usr/bin/env bash
# 必要な Debian パッケージを入れ、Oracle のスタンドイン（PostgreSQL）と画面（DISPLAY が無ければ Xvfb :99）を起動してビルドし、
#   bash run.sh test               全テストを実行する
#   bash run.sh start [接続文字列]   プログラムを起動する（例：bash run.sh start scott/tiger@orcl）
set -euo pipefail
cd "$(dirname "$0")"
pkgs="mono-runtime mono-devel libmono-system-windows-forms4.0-cil libmono-system-data4.0-cil
  libmono-system-configuration4.0-cil libmono-system-runtime-serialization4.0-cil libgdiplus
  xvfb xauth fonts-ipafont-gothic postgresql"
dpkg -s $pkgs >/dev/null 2>&1 || { apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q $pkgs; }
bash stubs/oracle-db.sh
if [ -z "${DISPLAY:-}" ]; then
  export DISPLAY=:99
  if ! grep -qs Xvfb "/proc/$(tr -d ' ' </tmp/.X99-lock 2>/dev/null)/comm"; then   # 前のマシンの古いロックは消す
    rm -f /tmp/.X99-lock /tmp/.X11-unix/X99
    Xvfb :99 -screen 0 1024x768x24 >/dev/null 2>&1 &
    for i in $(seq 20); do [ -e /tmp/.X11-unix/X99 ] && break; sleep 0.5; done
  fi
fi
export MONO_IOMAP=all
case "${1:-}" in
  test) dotnet test ZenvaVex.slnx -e HOME="$(mktemp -d)" ;;   # テストのレジストリは使い捨ての HOME に置く
  start) shift; dotnet build src/ZenvaVex -v q -nologo -clp:ErrorsOnly; exec mono src/ZenvaVex/bin/Debug/net48/ZenvaVex.exe "$@" ;;
  *) echo "usage: bash run.sh test | start [usr/pw@db]" >&2; exit 2 ;;
esac
