#!/usr/bin/env bash
# Loads the schema into a running MariaDB: each folder here is one database of the suite (its name as the code's
# Initial Catalog uses it), created afresh; _common/*.sql goes into every database first, then the folder's own
# *.sql files, subfolders included (a symlinked folder too, so two databases can share one schema), in path order
# (they may use DELIMITER). A file that fails is reported and the
# rest still load (exit status 1). Usage: load.sh SOCKET [DATABASE...]
set -euo pipefail
here="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
sock="$1"; shift
client=(mariadb --no-defaults --socket="$sock" -u "$(id -un)" --default-character-set=utf8mb4)
if [ $# -gt 0 ]; then dbs=("$@"); else dbs=(); for d in "$here"/*/; do n="$(basename "$d")"; [ "${n#_}" = "$n" ] && dbs+=("$n"); done; fi
failed=0
for db in "${dbs[@]}"; do
  "${client[@]}" -e "DROP DATABASE IF EXISTS \`$db\`; CREATE DATABASE \`$db\` CHARACTER SET utf8mb4 COLLATE utf8mb4_uca1400_as_ci;"
  while IFS= read -r f; do
    if ! "${client[@]}" "$db" < "$f"; then echo "load.sh: $f failed" >&2; failed=1; fi
  done < <(find "$here/_common" -name '*.sql' | LC_ALL=C sort; find -L "$here/$db" -name '*.sql' | LC_ALL=C sort)
  echo "loaded $db"
done
exit $failed
