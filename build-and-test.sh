#!/usr/bin/env bash
# Builds every part in Symeren.sln and runs every test project under tests/.
# net10.0 tests run with `dotnet test`, net48 tests under mono with xunit.console.
# Ends with one line "N passed, N failed", summed over all runs; exits non-zero when a build or test fails.
set -u
cd "$(dirname "$0")"
export DOTNET_CLI_TELEMETRY_OPTOUT=1 DOTNET_NOLOGO=1 DOTNET_CLI_UI_LANGUAGE=en
# The main program wants the culture ja-JP (short date yyyy/MM/dd): mono takes it from LANG.
monoenv="MONO_IOMAP=all LANG=ja_JP.UTF-8"
passed=0 failed=0 rc=0
log=$(mktemp)
if ! dotnet build Symeren.sln -nologo -v q -clp:ErrorsOnly > "$log" 2>&1; then
  cat "$log"; echo "build failed"; rc=1
fi
nuget=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
xunit48="$nuget/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
# One X server for every net48 test project, on a free display, stopped at the end whatever happens;
# -noreset: a test whose child process was the only client would otherwise leave it resetting as the next connects.
xpid=""
trap '[ -n "$xpid" ] && kill "$xpid" 2>/dev/null' EXIT
for proj in tests/*/*.csproj tests/*/*.vbproj; do
  [ -f "$proj" ] || continue
  grep -q "$(basename "$proj")" Symeren.sln || continue   # not in the build yet
  name=$(basename "$proj" | sed 's/\.[a-z]*proj$//')
  if grep -q '<TargetFramework>net48' "$proj"; then
    dll=$(dirname "$proj")/bin/Debug/net48/$name.dll
    if [ -z "$xpid" ]; then
      exec 3< <(Xvfb -displayfd 1 -nolisten tcp -noreset -screen 0 1280x1024x24 2>/dev/null & echo "pid $!")
      read -r _ xpid <&3; read -r display <&3; export DISPLAY=":$display"
    fi
    out=$( (cd "$(dirname "$dll")" && env $monoenv mono "$xunit48" "$(basename "$dll")" -noshadow) 2>&1 ) || rc=1
    echo "$out" | grep -vE '^\s*$' | tail -n 20
    line=$(echo "$out" | grep -oE 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+' | tail -n 1)
    if [ -z "$line" ]; then echo "$name: no test summary"; rc=1; failed=$((failed + 1)); continue; fi
    read -r t e f s <<<"$(echo "$line" | grep -oE '[0-9]+' | tr '\n' ' ')"
    passed=$((passed + t - e - f - s)); failed=$((failed + e + f))
  else
    out=$(dotnet test "$proj" --no-build -nologo 2>&1) || rc=1
    echo "$out" | grep -E 'Failed |error|Passed!|Failed!' | tail -n 40
    line=$(echo "$out" | grep -oE 'Failed: +[0-9]+, Passed: +[0-9]+' | tail -n 1)
    if [ -z "$line" ]; then echo "$name: no test summary"; rc=1; failed=$((failed + 1)); continue; fi
    read -r f p <<<"$(echo "$line" | grep -oE '[0-9]+' | tr '\n' ' ')"
    passed=$((passed + p)); failed=$((failed + f))
  fi
done
rm -f "$log"
echo "$passed passed, $failed failed"
exit $rc
