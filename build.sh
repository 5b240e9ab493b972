#!/usr/bin/env bash
# Installs what this machine lacks (Mono, xvfb), builds every project of Suite.sln and runs every test.
set -euo pipefail
cd "$(dirname "$0")"
need=""
command -v mono >/dev/null || need="$need mono-complete"
command -v xvfb-run >/dev/null || need="$need xvfb"
if [ -n "$need" ]; then
  apt-get update && DEBIAN_FRONTEND=noninteractive apt-get install -y $need
fi
export MONO_IOMAP=all
dotnet build Suite.sln
log=$(mktemp)
set +e
xvfb-run -a dotnet test Suite.sln --no-build -m:1 2>&1 | tee "$log"
rc=${PIPESTATUS[0]}
set -e
awk '/^(Passed|Failed)!/ { for (i = 1; i <= NF; i++) { if ($i == "Passed:") p += $(i+1); if ($i == "Failed:") f += $(i+1) } }
     END { printf "%d passed, %d failed\n", p, f }' FS='[ ,]+' "$log"
exit $rc
