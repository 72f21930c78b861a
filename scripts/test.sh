#!/usr/bin/env bash
# The test command: setup, the stand-ins on a fresh database made from src/DB_SEQ.sql, then every
# test under Xvfb. Exits non-zero when anything fails.
source "$(dirname "$0")/setup.sh"
work=$(mktemp -d)
start_stubs "$work/DB_SEQ.sqlite" "$work/alerts.log"
ALERT_LOG="$work/alerts.log" xvfb-run -a dotnet test "$root/tests/LorviZa.Tests" -nologo
