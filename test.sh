#!/bin/sh
# Builds and starts the site as start.sh does, runs the tests against it, and stops what it started.
cd "$(dirname "$0")"
./start.sh & site=$!
i=0
until curl -sf -o /dev/null http://127.0.0.1:8080/discussionforum.aspx; do
    i=$((i + 1))
    if [ $i -gt 180 ] || ! kill -0 $site 2>/dev/null; then echo "The site did not start." >&2; kill $site; exit 1; fi
    sleep 1
done
dotnet test tests; rc=$?
kill $site; wait $site
exit $rc
