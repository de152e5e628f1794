#!/bin/bash
# Installs (when missing) and starts the local Firebird 3 server that the program's database
# settings in 001_HtmlTranslation/src/app.config name: localhost, port 3050, SYSDBA/masterkey.
# Safe to run again: a server that already answers with these settings is left as it is.
set -e
FB_USER=SYSDBA
FB_PASSWORD=masterkey
FB_SECURITY_DB=/var/lib/firebird/3.0/system/security3.fdb

answers() {
    fbsvcmgr localhost/3050:service_mgr -user "$FB_USER" -password "$FB_PASSWORD" -info_server_version >/dev/null 2>&1
}

if [ ! -x /usr/sbin/fbguard ] || ! command -v fbsvcmgr >/dev/null; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq firebird3.0-server firebird3.0-utils >/dev/null
fi

if ! answers; then
    # A server started by the package answers to another password: stop it, so that the
    # embedded engine can set the password in the security database.
    pkill -x fbguard || true
    pkill -x firebird || true
    while pgrep -x firebird >/dev/null; do sleep 1; done
    printf "ALTER USER %s PASSWORD '%s';\nCOMMIT;\n" "$FB_USER" "$FB_PASSWORD" | isql-fb -q -user "$FB_USER" "$FB_SECURITY_DB"
    mkdir -p /run/firebird3.0
    # Started as the calling user, so that it can create the client database in that user's data store.
    /usr/sbin/fbguard -daemon -forever
    for i in $(seq 1 30); do
        answers && break
        sleep 1
    done
fi

if answers; then
    echo "Firebird answers on localhost:3050"
else
    echo "Firebird does not answer on localhost:3050 as $FB_USER" >&2
    exit 1
fi
