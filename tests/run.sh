#!/usr/bin/env bash
# Builds everything, starts what the tests need (the SQL Server stand-in on a fresh database,
# the site behind nginx on port 80, an X display with a system tray), runs all tests under Mono,
# and stops it all.
set -u
cd "$(dirname "$0")/.."
root=$PWD
dotnet build VideoStore.sln -nologo -v q -clp:ErrorsOnly || exit 1

run=$(mktemp -d)
cleanup() {
    [ -f /tmp/webapplication1-nginx.pid ] && kill "$(cat /tmp/webapplication1-nginx.pid)" 2>/dev/null
    kill $(jobs -p) 2>/dev/null
    rm -rf "$run"
}
trap cleanup EXIT

mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe "$run/Movies.db" 001_WebApplication1/src/Movies.sql > "$run/sqlserver.log" 2>&1 &
(cd "$run" && exec fastcgi-mono-server4 /applications=/webapplication1:"$root/001_WebApplication1/src" /socket=tcp:127.0.0.1:9000 > "$run/fastcgi.log" 2>&1) &
nginx -p "$root/001_WebApplication1" -c nginx.conf || exit 1
Xvfb :97 -screen 0 1024x768x24 > /dev/null 2>&1 &
export DISPLAY=:97 MONO_EVENTLOG_TYPE=local:$run/eventlog
mkdir -p "$run/eventlog/Application"
# A system tray on the display, as on a desktop, so that MyApp's icon docks.
for i in $(seq 50); do [ -S /tmp/.X11-unix/X97 ] && break; sleep 0.1; done
trayer --edge top --align right --widthtype pixel --width 120 --heighttype pixel --height 32 > /dev/null 2>&1 &
for i in $(seq 60); do
    grep -q listening "$run/sqlserver.log" && curl -s -o /dev/null -m 60 http://localhost/webapplication1/AdminHomePage.aspx && break
    sleep 1
done

runner=$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')/xunit.runner.console/2.9.3/tools/net452/xunit.console.exe
passed=0; failed=0
# WebTests run without an AppDomain of their own: Debian's Mono 6.8 can hang unloading one while its
# timer thread sorts timers. MyAppTests keep theirs, as MyApp reads its icons from its base folder.
# A runner that hangs is stopped; without a summary, its run counts as a failure.
for tests in "tests/MyAppTests/bin/Debug/net48/MyAppTests.dll" "tests/WebTests/bin/Debug/net48/WebTests.dll -noappdomain"; do
    timeout -k 10 600 mono "$runner" $tests -parallel none -noshadow | tee "$run/out.txt"
    total=$(sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\).*/\1 \2 \3/p' "$run/out.txt" | tail -1)
    set -- ${total:-0 1 0}
    passed=$((passed + $1 - $3)); failed=$((failed + $2 + $3))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
