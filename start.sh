#!/bin/sh
# Builds the site, starts the SQL Server stand-in, fastcgi-mono-server4 and nginx, and serves
# http://127.0.0.1:8080/discussionforum.aspx until stopped.
set -e
cd "$(dirname "$0")"
dotnet build src -v q -nologo
dotnet build stubs/SqlServer -v q -nologo -o stubs/SqlServer/bin
mkdir -p data/tmp
dotnet stubs/SqlServer/bin/SqlServer.dll src/Web.config src/App_Data/schema.sql data/forum.db & sql=$!
# Mono compiles the Language="vb" pages with vbnc, which stubs/ provides.
PATH="$PWD/stubs:$PATH" fastcgi-mono-server4 /applications=/:"$PWD/src" /socket=tcp:127.0.0.1:9000 & fcgi=$!
nginx -p "$PWD/" -c nginx.conf & web=$!
trap 'kill $sql $fcgi $web 2>/dev/null' INT TERM EXIT
echo "Serving http://127.0.0.1:8080/discussionforum.aspx"
wait
