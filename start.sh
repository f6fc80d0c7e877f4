#!/bin/bash
# Builds a part and serves its src/ folder at http://127.0.0.1:PORT/ with fastcgi-mono-server4
# behind nginx, in the foreground until stopped; it stops all it started when it ends.
set -e
cd "$(dirname "$0")"
part=${1%/}
[ -d "$part/src" ] || { echo "usage: ./start.sh PART [PORT], PART one of: $(ls -d 00*)"; exit 2; }
port=${2:-8080}
site=$PWD/$part/src
dotnet build "$site" -nologo -v q
run=$(mktemp -d)
trap 'kill $(jobs -p) 2>/dev/null; wait; rm -rf "$run"' EXIT
trap exit INT TERM
case $part in
002_FormAuthWithDB)
	mcs -r:System.Data -r:Mono.Data.Sqlite -out:"$run/SqlServerStub.exe" stubs/SqlServerStub.cs
	mono "$run/SqlServerStub.exe" "$part/FormAuthUsers.sql" & ;;
003_AuthSample)
	mcs -t:library -r:System.Web -out:"$site/bin/WindowsAuthStub.dll" stubs/WindowsAuthStub.cs ;;
esac
fastcgi-mono-server4 --applications=/:"$site" --socket=unix:"$run/fcgi" &
cat > "$run/nginx.conf" <<CONF
user root;
pid $run/nginx.pid;
error_log stderr;
events {}
http {
	access_log off;
	client_body_temp_path $run;
	server {
		listen 127.0.0.1:$port;
		root $site;
		location / {
			include /etc/nginx/fastcgi.conf;
			fastcgi_param PATH_INFO "";
			fastcgi_pass unix:$run/fcgi;
		}
	}
}
CONF
nginx -c "$run/nginx.conf" -g 'daemon off;' &
echo "$part: http://127.0.0.1:$port/"
wait
