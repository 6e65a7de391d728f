#!/bin/bash
# Builds everything, starts the site, runs the tests and stops the site again.
set -e
cd "$(dirname "$0")"
dotnet build tests
mkdir -p .run
./run.sh > .run/site.log 2>&1 &
site=$!
trap 'kill $site; wait $site || true' EXIT
for i in $(seq 120); do
  curl -s -f -o /dev/null http://127.0.0.1:8080/mireRix/WebForm2.aspx && break
  kill -0 $site 2>/dev/null || { cat .run/site.log; exit 1; }
  sleep 1
done
dotnet test tests --no-build
