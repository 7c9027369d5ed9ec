# Shared by test.sh and start.sh: installs what is missing, builds everything, and starts the
# SQL Server stand-in (stubs/SqlServer) on a free local port with the database file in $DB_FILE.
set -euo pipefail
ROOT="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
cd "$ROOT"

if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v xauth >/dev/null; then
    apt-get update
    DEBIAN_FRONTEND=noninteractive apt-get install -y mono-complete xvfb xauth
fi

dotnet build DiagramControl.slnx -c Release -nologo -v quiet

# The code's paths use backslashes (Windows); Mono maps them to slashes.
export MONO_IOMAP=all

start_database() {
    PORT="$(python3 -c 'import socket; s = socket.socket(); s.bind(("127.0.0.1", 0)); print(s.getsockname()[1])')"
    LOG="$(mktemp)"
    dotnet stubs/SqlServer/bin/Release/net10.0/SqlServer.dll "$PORT" "$DB_FILE" src/Schema.sql >"$LOG" 2>&1 &
    DB_PID=$!
    trap 'kill $DB_PID 2>/dev/null || true' EXIT
    for _ in $(seq 1 100); do
        grep -q "listening" "$LOG" && break
        kill -0 $DB_PID 2>/dev/null || { cat "$LOG"; exit 1; }
        sleep 0.1
    done
    export DIAGRAM_CONNECTION="Data Source=127.0.0.1,$PORT;Initial Catalog=Architektur;User ID=sa;Password=sa"
}
