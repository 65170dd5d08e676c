#!/usr/bin/env bash
# Builds everything and runs all tests (needs the Debian packages that .ci/run installs).
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
xvfb-run -a dotnet test MailFiling.slnx --blame-hang-timeout 5m "$@"
