#!/usr/bin/env bash
# The README's one test command: restores and builds the whole suite, runs every test project
# under Mono with xunit's console runner, and ends with a line "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build Suite.sln -nologo -v q || { echo "0 passed, 1 failed"; exit 1; }
# The SQL Server stand-in, on a port of its own with a fresh data folder, for the tests that need it.
sqldata=$(mktemp -d)
port=$(bash stubs/SqlServer/start.sh $((20000 + RANDOM % 20000)) "$sqldata") || { echo "0 passed, 1 failed"; exit 1; }
# A second one plays the LocalDB instance (stubs/SqlLocalDb: its owner logs in with no credentials).
ldbdata=$(mktemp -d)
ldbport=$(bash stubs/SqlServer/start.sh $((port + 1)) "$ldbdata" stubs/SqlLocalDb/logins.txt) || { echo "0 passed, 1 failed"; exit 1; }
trap 'kill $(cat "$sqldata/server.pid") $(cat "$ldbdata/server.pid") 2>/dev/null' EXIT
export SQLSTANDIN="127.0.0.1,$port" SQLLOCALDB_SERVER="127.0.0.1,$ldbport"
# The label printer's port (stubs/Printer): a pseudo-terminal opened as a serial port.
mkdir -p stubs/Printer/bin && gcc -shared -fPIC -O2 -o stubs/Printer/bin/libptymodem.so stubs/Printer/ptymodem.c -ldl || { echo "0 passed, 1 failed"; exit 1; }
export LD_PRELOAD=$PWD/stubs/Printer/bin/libptymodem.so
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
out=$(mktemp -d)
for dll in tests/*/bin/Debug/*.Tests.dll; do
  name=$(basename "$dll" .dll)
  # A runner that leaves no result file (Mono now and then hangs at its exit) gets one more run.
  for try in 1 2; do
    timeout 600 xvfb-run -a mono "$runner" "$dll" -noshadow -parallel none -xml "$out/$name.xml" || true
    [ -f "$out/$name.xml" ] && break
    [ $try = 1 ] && echo "tests/run.sh: $name left no result file; running it once more"
  done
done
python3 - "$out" <<'PY'
import glob, sys, xml.etree.ElementTree as ET
passed = failed = 0
for f in glob.glob(sys.argv[1] + "/*.xml"):
    for a in ET.parse(f).getroot().iter("assembly"):
        passed += int(a.get("passed", 0))
        failed += int(a.get("failed", 0)) + int(a.get("errors", 0))
expected = len(glob.glob("tests/*/bin/Debug/*.Tests.dll"))
failed += expected - len(glob.glob(sys.argv[1] + "/*.xml"))
print(f"{passed} passed, {failed} failed")
sys.exit(1 if failed or not passed else 0)
PY
