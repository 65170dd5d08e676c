#!/usr/bin/env bash
# Builds everything and runs all tests (needs the Debian packages that .ci/run installs).
# Starts the local servers the tests use, on loopback, and stops them afterwards.
set -euo pipefail
cd "$(dirname "$0")"
stubs/imap/dovecot.sh start
trap 'stubs/imap/dovecot.sh stop' EXIT
xvfb-run -a dotnet test MailFiling.slnx --blame-hang-timeout 5m "$@"
