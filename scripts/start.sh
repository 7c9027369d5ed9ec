#!/usr/bin/env bash
# Starts the example host with the SQL Server stand-in. Usage: scripts/start.sh [ApplikationNr]
# The database is kept in $DIAGRAM_DB (default ~/.diagramcontrol/architektur.db) between starts.
source "$(dirname "$0")/common.sh"
DB_FILE="${DIAGRAM_DB:-$HOME/.diagramcontrol/architektur.db}"
mkdir -p "$(dirname "$DB_FILE")"
start_database

cd example/bin/Release/net48
if [ -n "${DISPLAY:-}" ]; then
    mono Example.exe "$DIAGRAM_CONNECTION" "${1:-1}"
else
    xvfb-run -a mono Example.exe "$DIAGRAM_CONNECTION" "${1:-1}"
fi
