#!/usr/bin/env bash
# Builds the library and its tests, then runs every test under Mono, with Xvfb for the
# Windows Forms parts. Prints "N passed, N failed" and exits non-zero on any failure.
set -uo pipefail
cd "$(dirname "$0")/.."

dotnet build stubs/SqlServerStandIn -nologo -v q || exit 1
dotnet build tests/PostStreamCoreAPI.Tests -nologo -v q || exit 1

# The SQL Server stand-in on 127.0.0.1 (basicConfig.json's ServerIP), with new databases.
data=$(mktemp -d)
mono stubs/SqlServerStandIn/bin/Debug/net48/SqlServerStandIn.exe "$data" > "$data/stand-in.log" 2>&1 &
standin=$!
trap 'kill $standin 2>/dev/null; rm -rf "$data"' EXIT
for _ in $(seq 50); do grep -q "stand-in on" "$data/stand-in.log" && break; sleep 0.2; done

out=tests/PostStreamCoreAPI.Tests/bin/Debug/net48
rm -f "$out/results.xml"
(cd "$out" && MONO_IOMAP=all xvfb-run -a timeout 600 mono xunit.console.exe PostStreamCoreAPI.Tests.dll -noappdomain -xml results.xml)
rc=$?

summary=$(grep -o '<assembly [^>]*>' "$out/results.xml" 2>/dev/null)
count() { echo "$summary" | grep -o " $1=\"[0-9]*\"" | grep -o '[0-9]*'; }
passed=$(count passed); failed=$(count failed); errors=$(count errors)
echo "${passed:-0} passed, $(( ${failed:-0} + ${errors:-1} )) failed"
exit $rc
