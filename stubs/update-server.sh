#!/usr/bin/env bash
# Stand-in for the product's update server (a host that is not here): serves the change log and
# the update file in stubs/update-server/ over HTTP on 127.0.0.1, with Python's built-in http.server.
# Usage: stubs/update-server.sh [port]   (default 8765)
exec python3 -m http.server "${1:-8765}" --bind 127.0.0.1 --directory "$(dirname "$0")/update-server"
