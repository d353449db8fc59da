#!/usr/bin/env bash
# Starts QC Mobile (bin/Lanvalor.QC.Mobile.exe) against the SQL Server stand-in on this machine:
#   Lanvalor.QC.Mobile/src/start-qcmobile.sh [/setup] [/debug]
# Starts the database (stubs/SqlServer/start-db.sh) if it is not running, then the program under Xvfb when no
# DISPLAY is set, with a window manager (Debian's openbox) when none runs on the display: only a
# window manager activates windows (frmSync, the Sync button's window, starts its sync when activated). Its
# connection settings (127.0.0.1, database LanvalorQC_Mobile, SQL login ProduceManager) are
# in Lanvalor.QC.Mobile.exe.config as user-scoped defaults, which Mono does not read; so on the first start they
# are also written where the program's own MigratableSettings looks for a previous installation's user.config,
# and the program copies them into its user settings. /setup opens the server dialog to change them.
set -euo pipefail
if [ -z "${DISPLAY:-}" ]; then exec xvfb-run -a -s "-screen 0 1280x1024x24" "$0" "$@"; fi
repo="$(cd "$(dirname "${BASH_SOURCE[0]}")/../.." && pwd)"
"$repo/stubs/SqlServer/start-db.sh" start
legacy="$HOME/.local/share/RentaRio_Software_Limi/Lanvalor.QC.Mobile.exe_standin/1.0.0.0"
if [ ! -f "$legacy/user.config" ]; then
  mkdir -p "$legacy"
  python3 - "$repo/bin/Lanvalor.QC.Mobile.exe.config" "$legacy/user.config" <<'PY'
import re, sys
cfg = open(sys.argv[1]).read()
block = re.search(r'<Lanvalor\.QC\.Common\.My\.MySettings>.*?</Lanvalor\.QC\.Common\.My\.MySettings>', cfg, re.S).group(0)
values = dict(re.findall(r'<setting name="(\w+)" serializeAs="String">\s*<value>(.*?)</value>', block, re.S))
values.setdefault('ConnectionTimeout', '30')
out = ['<?xml version="1.0" encoding="utf-8"?>', '<configuration>', '  <userSettings>', '    <Lanvalor.QC.Common.My.MySettings>']
out += ['      <setting name="%s" serializeAs="String"><value>%s</value></setting>' % kv for kv in values.items()]
out += ['    </Lanvalor.QC.Common.My.MySettings>', '  </userSettings>', '</configuration>', '']
open(sys.argv[2], 'w').write('\n'.join(out))
PY
fi
cd "$repo/bin"
export MONO_IOMAP=all
if ! xprop -root _NET_SUPPORTING_WM_CHECK 2>/dev/null | grep -q 'window id'; then
  openbox >/dev/null 2>&1 &
fi
exec mono Lanvalor.QC.Mobile.exe "$@"
