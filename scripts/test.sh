#!/usr/bin/env bash
# The project's test command: starts PostgreSQL with a fresh database and the site, runs the tests against them, and stops both after.
set -euo pipefail
cd "$(dirname "$0")/.."
trap 'bash scripts/stop.sh' EXIT
bash scripts/start.sh --fresh
dotnet test tests/Tests.vbproj
