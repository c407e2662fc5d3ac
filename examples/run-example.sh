#!/usr/bin/env bash
# Makes a sample installation (basicConfig.json beside the example, a sample root, one document
# in the SQL Server stand-in) and asks the example where that document is and who holds it.
set -euo pipefail
cd "$(dirname "$0")/.."
sample_guid=5d0c7a3e-2f41-4b8e-9c61-0a7e4f2b9d13
guid=${1:-$sample_guid}

dotnet build stubs/SqlServerStandIn -nologo -v q
dotnet build examples/SampleSetup -nologo -v q
dotnet build examples/PostStreamExample -nologo -v q

sample=$(mktemp -d)
mono stubs/SqlServerStandIn/bin/Debug/net48/SqlServerStandIn.exe "$sample/sql" > "$sample/stand-in.log" 2>&1 &
standin=$!
trap 'kill $standin 2>/dev/null; rm -rf "$sample"' EXIT
for _ in $(seq 50); do grep -q "stand-in on" "$sample/stand-in.log" && break; sleep 0.2; done

out=examples/PostStreamExample/bin/Debug/net48
MONO_IOMAP=all mono examples/SampleSetup/bin/Debug/net48/SampleSetup.exe "$out" "$sample/root" "$sample_guid"
(cd "$out" && MONO_IOMAP=all mono PostStreamExample.exe "$guid")
