#!/usr/bin/env bash
# Builds everything and runs all tests under Mono (installing Mono and Xvfb when missing); ends with "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")"
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null; then
    apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete xvfb xauth >/dev/null || exit 1
fi
./build.sh || exit 1
for project in tests/*/*.??proj; do
    dotnet build "$project" -nologo -v q -clp:ErrorsOnly || exit 1
done
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
# A new user on a fresh Documents folder, on a C: path as a Windows profile has; the code's paths use backslashes.
export HOME="$(mktemp -d)/C:/Users/tester/Documents"
mkdir -p "$HOME"
export MONO_IOMAP=all
passed=0; failed=0
for project in tests/*/*.??proj; do
    name=$(basename "${project%.*}")
    log=$(mktemp)
    (cd build && timeout 1800 xvfb-run -a mono "$runner" "$name.dll" -noshadow -parallel none) 2>&1 | tee "$log"
    total=$(grep -oE 'Total: [0-9]+' "$log" | tail -1 | grep -oE '[0-9]+' || echo 0)
    bad=$(grep -oE 'Failed: [0-9]+' "$log" | tail -1 | grep -oE '[0-9]+' || echo 0)
    errors=$(grep -oE 'Errors: [0-9]+' "$log" | tail -1 | grep -oE '[0-9]+' || echo 0)
    bad=$((bad + errors))
    if ! grep -q 'Total: ' "$log"; then bad=$((bad + 1)); fi
    passed=$((passed + total - bad)); failed=$((failed + bad))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
