#!/bin/bash
# Starts the store on this machine: installs what is missing, builds, starts MariaDB with the
# store's database (created from src/bvsql/ if missing) and serves src/ at http://127.0.0.1:8080/.
set -e
cd "$(dirname "$0")/.."
REPO="$(pwd)"
ROOT="$REPO/src"

PKGS="mono-complete apache2 libapache2-mod-mono mono-apache-server4 mariadb-server mariadb-client curl python3-aiosmtpd"
MISSING=""
for p in $PKGS; do dpkg -s "$p" >/dev/null 2>&1 || MISSING="$MISSING $p"; done
if [ -n "$MISSING" ]; then
    apt-get update -q
    DEBIAN_FRONTEND=noninteractive apt-get install -y -q $MISSING
fi

dotnet build "$ROOT/App.vbproj" -nologo -v q

# Mail sink: an SMTP server on 127.0.0.1:2525 (where system.net/mailSettings in web.config points) that
# keeps each message it gets as a file in the maildir /tmp/store-mail (new messages in new/).
if ! (exec 3<>/dev/tcp/127.0.0.1/2525) 2>/dev/null; then
    mkdir -p /tmp/store-mail/new /tmp/store-mail/cur /tmp/store-mail/tmp
    setsid nohup /usr/bin/python3 -m aiosmtpd -n -l 127.0.0.1:2525 -c aiosmtpd.handlers.Mailbox /tmp/store-mail >/tmp/store-mail.log 2>&1 </dev/null &
    for i in $(seq 1 10); do (exec 3<>/dev/tcp/127.0.0.1/2525) 2>/dev/null && break; sleep 1; done
fi

# Database: the store's own user, and the store's tables if the database lacks them.
service mariadb start >/dev/null 2>&1 || service mysql start
for i in $(seq 1 30); do mysqladmin ping >/dev/null 2>&1 && break; sleep 1; done
mysql <<'SQL'
CREATE DATABASE IF NOT EXISTS store CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'store'@'localhost' IDENTIFIED BY 'store';
CREATE USER IF NOT EXISTS 'store'@'127.0.0.1' IDENTIFIED BY 'store';
GRANT ALL PRIVILEGES ON *.* TO 'store'@'localhost';
GRANT ALL PRIVILEGES ON *.* TO 'store'@'127.0.0.1';
SQL
if [ -z "$(mysql -N store -e "SHOW TABLES LIKE 'bvc_WishList'")" ]; then
    for f in CreateTables CreateProcs Populate; do
        { echo 'DELIMITER $$'; sed -e 's/\r$//' -e 's/^[Gg][Oo][[:space:]]*$/$$/' "$ROOT/bvsql/$f.sql"; echo '$$'; } | mysql store
    done
fi

# Apache runs its children as www-data: they must reach the web root and write what the site writes.
d="$ROOT"
while [ "$d" != "/" ]; do chmod o+x "$d"; d="$(dirname "$d")"; done
chmod -R o+rX "$ROOT"
chgrp www-data "$ROOT/web.config" && chmod g+w "$ROOT/web.config"
mkdir -p "$ROOT/images" "$ROOT/files" && chgrp -R www-data "$ROOT/images" "$ROOT/files" && chmod -R g+w "$ROOT/images" "$ROOT/files"

sed "s#@ROOT@#$ROOT#g" scripts/apache-store.conf > /etc/apache2/sites-available/store.conf
a2dismod -q mod_mono_auto >/dev/null 2>&1 || true
a2enmod -q mod_mono speling >/dev/null
a2ensite -q store >/dev/null
chmod -R o+rX "$REPO/stubs/services"
chgrp www-data "$REPO/stubs/services/App_Data" && chmod g+w "$REPO/stubs/services/App_Data"
sed "s#@STUBS@#$REPO/stubs/services#g" scripts/apache-services.conf > /etc/apache2/sites-available/services.conf
a2ensite -q services >/dev/null
apache2ctl stop >/dev/null 2>&1 || true
for i in $(seq 1 30); do pgrep -x apache2 >/dev/null || break; sleep 1; done
rm -f /tmp/mod_mono_dashboard_* /tmp/mod_mono_server_*
apache2ctl start
for i in $(seq 1 60); do curl -sf -o /dev/null http://127.0.0.1:8080/NotConfigured.aspx && break; sleep 1; done
echo "Store running at http://127.0.0.1:8080/"
