#!/usr/bin/env bash
# The start command: setup, the stand-ins on data/DB_SEQ.sqlite (kept between starts; alerts land
# in data/alerts.log), then the program itself, under Xvfb only when no DISPLAY is set.
source "$(dirname "$0")/setup.sh" fonts-thai-tlwg
mkdir -p "$root/data"
start_stubs "$root/data/DB_SEQ.sqlite" "$root/data/alerts.log"
cd "$root/src/bin/Debug/net48"
if [ -n "${DISPLAY:-}" ]; then
  mono LorviZa.exe
else
  xvfb-run -a mono LorviZa.exe
fi
