#!/usr/bin/env bash
# Builds the three programs, lays out what each needs and starts it under Mono on the caller's
# DISPLAY; or builds all three with their tests and runs the tests. See README.md.
#   ./run.sh test | lan | datarep | tiss
set -euo pipefail
root=$(cd "$(dirname "$0")" && pwd)
# TISS writes its XML under the lower-cased path of its folder, as Windows allows: so every program
# runs from a folder whose path is in lower case.
out=/tmp/office
export MONO_IOMAP=all
# The desktop's folder opener that these machines lack: a stand-in, first on PATH.
export PATH="$root/stubs/opener:$PATH"

build() {  # project folder
  dotnet build "$root/$1" -nologo -v q -o "$out/$2" > "$out/$2.build.log" || { cat "$out/$2.build.log"; exit 1; }
}

# Makes DIR/NAME.mdb, when it is missing, from db/NAME.sql and the rows in db/NAME/TABLE.csv (an
# empty field is a null).
mdb() {  # dir name
  local file="$1/$2.mdb" csv table
  [ -e "$file" ] && return
  mkdir -p "$1"
  sqlite3 "$file" < "$root/db/$2.sql"
  for csv in "$root/db/$2"/*.csv; do
    [ -e "$csv" ] || continue
    table=$(basename "$csv" .csv)
    sqlite3 "$file" ".import --csv --skip 1 '$csv' '$table'"
    sqlite3 "$file" "UPDATE [$table] SET $(sqlite3 "$file" "SELECT group_concat('[' || name || '] = NULLIF([' || name || '], '''')', ', ') FROM pragma_table_info('$table')")"
  done
}

# TISS's XML folder: the program writes into xml (its path lower-cased) and opens XML.
xml() {  # dir
  mkdir -p "$1/xml"
  [ -e "$1/XML" ] || ln -s xml "$1/XML"
}

mkdir -p "$out"
case "${1:-}" in
  lan)
    build 001_computersLAN/src lan
    exec "$root/stubs/lan/run" mono "$out/lan/computersLAN.exe" ;;
  datarep)
    build 002_DataRep/src datarep
    mdb "$out/datarep" Consult
    cd "$out/datarep" && exec mono DataRep.exe ;;
  tiss)
    build 003_TISS/src tiss
    mdb "$out/tiss" Consult
    mdb "$out/tiss" TISS
    xml "$out/tiss"
    cd "$out/tiss" && exec mono TISS.exe ;;
  test)
    rm -rf "$out"/test-*
    build 001_computersLAN/tests test-lan
    build 002_DataRep/tests test-datarep
    build 003_TISS/tests test-tiss
    # Each test starts from these databases, copied beside the programs.
    mdb "$out/test-datarep/sample" Consult
    mdb "$out/test-tiss/sample" Consult
    mdb "$out/test-tiss/sample" TISS
    xml "$out/test-tiss"
    status=0
    for part in lan datarep tiss; do
      runner=(mono "$out/test-$part/xunit.console.exe")
      [ $part = lan ] && runner=("$root/stubs/lan/run" "${runner[@]}")
      (cd "$out/test-$part" && "${runner[@]}" ./*.Tests.dll -noappdomain -parallel none -xml "$out/test-$part.xml") || status=1
    done
    python3 - "$out"/test-*.xml <<'PY'
import sys, xml.etree.ElementTree as ET
runs = [ET.parse(f).getroot().find('assembly') for f in sys.argv[1:]]
print(f"{sum(int(a.get('passed')) for a in runs)} passed, {sum(int(a.get('failed')) + int(a.get('errors', 0)) for a in runs)} failed")
PY
    exit $status ;;
  *)
    echo "usage: $0 test | lan | datarep | tiss" >&2; exit 2 ;;
esac
