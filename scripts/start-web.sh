#!/bin/bash
# Starts the web part (001_alneRiaWeb): the database stand-in if it isn't running, a build of the
# web part if its output is missing or older than its sources, Debian's mono FastCGI server for the
# site root 001_alneRiaWeb/src and nginx in front of it (001_alneRiaWeb/host/nginx.conf, a second
# nginx with its own pid/log/temp folders under data/web), then waits until the site answers and
# prints its address.
set -e
cd "$(dirname "$0")/.."
ROOT=$(pwd)
SITE=001_alneRiaWeb/src
CONF=001_alneRiaWeb/host/nginx.conf
RUN=data/web
LISTEN=$(sed -n 's/^ *listen  *\([0-9.]*:[0-9]*\);.*/\1/p' $CONF | head -1)
FCGI=$(sed -n 's/^ *fastcgi_pass  *\([0-9.]*:[0-9]*\);.*/\1/p' $CONF | head -1)
URL="http://$LISTEN/"
export MONO_IOMAP=all
mkdir -p $RUN

listening() { (exec 3<>"/dev/tcp/${1%:*}/${1#*:}") 2>/dev/null; }
# The servers outlive this script: they must not keep a descriptor it inherited (e.g. the lock file of a
# caller's flock, which they would then hold for good).
closefds() { for fd in $(ls /proc/$BASHPID/fd); do [ "$fd" -gt 2 ] && eval "exec $fd>&-"; done 2>/dev/null; true; }

bash scripts/start-db.sh

# Build when the site's assembly is missing or a source it compiles is newer.
DLL=$SITE/bin/alneRiaWeb.dll
if [ ! -f $DLL ] || [ -n "$(find $SITE 002_alneRiaPrintApp/src/DataSet1.vb 002_alneRiaPrintApp/src/MyDataBase.vb stubs/Logger stubs/ExcelCreator -name '*.vb' -newer $DLL -o -name '*.vbproj' -newer $DLL | grep -v '/obj/' | head -1)" ]; then
    flock /tmp/alneria-build.lock dotnet build $SITE/alneRiaWeb.vbproj -nologo -v q
fi

# Folders the site needs: temp (MyExcel lists it) and 集計済フォルダパス & 選挙コード from the seed's
# settings (the report pages list it).
mkdir -p $SITE/temp
seed() { sed -n "s/^('$1', '\([^']*\)'.*/\1/p" db/seed.sql; }
DONE_DIR="$(seed 集計済フォルダパス)" CODE="$(seed 選挙コード)"
[ -z "$DONE_DIR" ] || (cd $SITE && mkdir -p "$DONE_DIR$CODE")

if ! listening $FCGI; then
    (closefds; cd $SITE && exec setsid sh -c 'echo $$ > "$0"; exec fastcgi-mono-server4 "$@"' "$ROOT/$RUN/fastcgi.pid" \
        --applications=/:"$ROOT/$SITE" --socket=tcp:$FCGI --logfile="$ROOT/$RUN/fastcgi.log" --loglevels=Standard \
        > "$ROOT/$RUN/fastcgi.out" 2>&1 < /dev/null &)
    for i in $(seq 1 60); do listening $FCGI && break; sleep 0.5; done
fi
if ! listening $LISTEN; then
    (closefds; nginx -p "$ROOT/" -c $CONF -e $RUN/error.log)
fi

# The first request compiles the pages: wait until the start page answers.
for i in $(seq 1 240); do
    code=$(curl -s -o /dev/null -w '%{http_code}' "${URL}Default.aspx" || true)
    [ "$code" = 200 ] && break
    sleep 0.5
done
if [ "$code" != 200 ]; then
    echo "the site at $URL does not answer (HTTP $code); see $RUN/fastcgi.log and $RUN/error.log" >&2
    exit 1
fi
echo "Web site: $URL"
