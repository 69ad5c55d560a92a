#!/usr/bin/env bash
# Starts the stand-in for Microsoft SQL Server (stubs/SqlServer, a TDS listener over SQLite) in the
# background when nothing listens on its port yet, building it first when its exe is missing or
# older than its sources, and waits until the port answers. Log: data/sqlserver.log. Idempotent.
set -euo pipefail
root="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
dir="$root/stubs/SqlServer"
exe="$dir/bin/Release/net48/SqlServerStandIn.exe"
port="$(grep -o 'key="Port" value="[0-9]*"' "$dir/App.config" | grep -o '[0-9]\+' || echo 14330)"

listening() { (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null; }

# One start at a time: two at once would both create the database file.
exec 9>/tmp/alneria-db-start.lock
flock 9
if listening; then
    echo "database stand-in already listening on 127.0.0.1:$port"
    exit 0
fi

if [ ! -f "$exe" ] || [ -n "$(find "$dir" -maxdepth 1 -newer "$exe" \( -name '*.vb' -o -name '*.vbproj' -o -name 'App.config' \))" ]; then
    flock /tmp/alneria-build.lock dotnet build -c Release -nologo -v q "$dir/SqlServerStandIn.vbproj"
fi

mkdir -p "$root/data"
cd "$root"
setsid nohup mono "$exe" >>"$root/data/sqlserver.log" 2>&1 9>&- </dev/null &
pid=$!

for _ in $(seq 1 60); do
    if listening; then
        echo "database stand-in listening on 127.0.0.1:$port (pid $pid, log data/sqlserver.log)"
        exit 0
    fi
    if ! kill -0 "$pid" 2>/dev/null; then break; fi
    sleep 0.5
done
echo "database stand-in did not start; see data/sqlserver.log:" >&2
tail -n 20 "$root/data/sqlserver.log" >&2 || true
exit 1
