#!/bin/bash
# Builds the Firebird 3 database CWBCFBDB afresh from database/CWBCFBDB.sql (an existing file is
# replaced), points the alias CWBCFBDB at it in databases.conf and gives the accounts the programs
# log in with the passwords they send: IBA80C03UR (console and server manager), YOUR_DB_USER
# (database updater) and SYSDBA (database updater, old database). Run it as root.
#
#   database/setup.sh [password of IBA80C03UR]
#
# The password defaults to LOGIN_CODE_PLACEHOLDER, which the console sends; the server manager
# sends YOUR_DB_PASSWORD. CWBCFBDB_FILE overrides where the database file goes. Firebird is
# started when it is not running.
set -e

DIR=$(cd "$(dirname "$0")" && pwd)
DB_FILE=${CWBCFBDB_FILE:-/var/lib/firebird/3.0/data/CWBCFBDB.fdb}
IBA_PASSWORD=${1:-LOGIN_CODE_PLACEHOLDER}
FB_ETC=/etc/firebird/3.0
SYSDBA_PASSWORD=YOUR_SYSDBA_PASSWORD

if ! pgrep -x fbguard >/dev/null; then
    mkdir -p /run/firebird3.0
    chown firebird:firebird /run/firebird3.0
    su firebird -s /bin/sh -c "/usr/sbin/fbguard -daemon -forever"
fi
for i in $(seq 30); do
    (exec 3<>/dev/tcp/127.0.0.1/3050) 2>/dev/null && break
    sleep 1
done

mkdir -p "$(dirname "$DB_FILE")"
chown firebird:firebird "$(dirname "$DB_FILE")"

# SYSDBA has the password this script gives it, or on a new install the one in SYSDBA.password.
# An old database is shut down first, which ends the connections still open on it.
INSTALL_PASSWORD=$(sed -n 's/^ISC_PASSWORD="\{0,1\}\([^"]*\)"\{0,1\}$/\1/p' "$FB_ETC/SYSDBA.password" 2>/dev/null)
SYSDBA_NOW=
for PW in "$SYSDBA_PASSWORD" "$INSTALL_PASSWORD"; do
    [ -n "$PW" ] || continue
    if gfix -shut full -force 0 -user SYSDBA -password "$PW" "localhost:$DB_FILE" >/dev/null 2>&1; then
        SYSDBA_NOW=$PW
        break
    fi
done
rm -f "$DB_FILE"
CREATED=
for i in 1 2 3 4 5; do
    for PW in $SYSDBA_NOW "$SYSDBA_PASSWORD" "$INSTALL_PASSWORD"; do
        [ -n "$PW" ] || continue
        if echo "CREATE DATABASE 'localhost:$DB_FILE' USER 'SYSDBA' PASSWORD '$PW' PAGE_SIZE 8192;" \
            | isql-fb -q >/dev/null 2>&1; then
            SYSDBA_NOW=$PW
            CREATED=1
            break 2
        fi
    done
    sleep 1
done
if [ -z "$CREATED" ]; then
    echo "setup.sh: cannot create $DB_FILE as SYSDBA" >&2
    exit 1
fi

isql-fb -q -b -user SYSDBA -password "$SYSDBA_NOW" -i "$DIR/CWBCFBDB.sql" "localhost:$DB_FILE"

isql-fb -q -b -user SYSDBA -password "$SYSDBA_NOW" "localhost:$DB_FILE" <<EOF
CREATE OR ALTER USER IBA80C03UR PASSWORD '$IBA_PASSWORD';
CREATE OR ALTER USER YOUR_DB_USER PASSWORD 'YOUR_LOGIN_CODE';
SET TERM ^ ;
EXECUTE BLOCK AS
DECLARE VARIABLE N VARCHAR(63);
BEGIN
    FOR SELECT TRIM(RDB\$RELATION_NAME) FROM RDB\$RELATIONS WHERE COALESCE(RDB\$SYSTEM_FLAG, 0) = 0 INTO :N DO
        EXECUTE STATEMENT 'GRANT ALL ON ' || N || ' TO PUBLIC';
    FOR SELECT TRIM(RDB\$PROCEDURE_NAME) FROM RDB\$PROCEDURES WHERE COALESCE(RDB\$SYSTEM_FLAG, 0) = 0 INTO :N DO
        EXECUTE STATEMENT 'GRANT EXECUTE ON PROCEDURE ' || N || ' TO PUBLIC';
    FOR SELECT TRIM(RDB\$GENERATOR_NAME) FROM RDB\$GENERATORS WHERE COALESCE(RDB\$SYSTEM_FLAG, 0) = 0 INTO :N DO
        EXECUTE STATEMENT 'GRANT USAGE ON SEQUENCE ' || N || ' TO PUBLIC';
END^
SET TERM ; ^
GRANT ALTER ANY SEQUENCE TO USER YOUR_DB_USER;
COMMIT;
ALTER USER SYSDBA PASSWORD '$SYSDBA_PASSWORD';
COMMIT;
EOF
if [ -f "$FB_ETC/SYSDBA.password" ]; then
    sed -i "s/^ISC_PASSWORD=.*/ISC_PASSWORD=\"$SYSDBA_PASSWORD\"/" "$FB_ETC/SYSDBA.password"
fi

sed -i '/^[[:space:]]*CWBCFBDB[[:space:]]*=/d' "$FB_ETC/databases.conf"
echo "CWBCFBDB=$DB_FILE" >> "$FB_ETC/databases.conf"

echo "CWBCFBDB = $DB_FILE ready"
