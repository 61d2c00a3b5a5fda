#!/usr/bin/env bash
# Stand-in for the update server: it only serves files, so Python's http.server does it,
# bound to 127.0.0.1. Put LastUpdate.txt (the newest update's date, dd/MM/yyyy) and
# ECUS4NETUpdateAuto.EXE (text that begins with a version and "|") into the folder.
# Usage: stubs/update-server.sh FOLDER [PORT]   (PORT defaults to 8000)
exec python3 -m http.server "${2:-8000}" --bind 127.0.0.1 --directory "$1"
