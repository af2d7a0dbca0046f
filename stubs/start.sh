#!/usr/bin/env bash
# Starts what the tests and the example need, all on this machine (run as root):
#  - Debian's PostgreSQL, with the login shp1 and the database "Detail" (schema: sqlserver/schema.sql);
#  - the SQL Server stand-in (sqlserver/) on 127.0.0.1:1433, handing statements on to PostgreSQL;
#  - Debian's sshd on 127.0.0.1:2222 with internal-sftp and the user shp1ftp, upload folder ~/upload.
# Each is left alone when it already runs. Returns once all listen.
set -e
here=$(cd "$(dirname "$0")" && pwd)
run=/tmp/shp1-stubs
mkdir -p "$run"

listening() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }
wait_for() { for _ in $(seq 1 100); do listening "$1" && return 0; sleep 0.3; done; echo "nothing listens on $1" >&2; return 1; }

# PostgreSQL
version=$(ls /etc/postgresql | sort -n | tail -1)
listening 5432 || pg_ctlcluster "$version" main start
wait_for 5432
psql_pg() { su postgres -c "psql -v ON_ERROR_STOP=1 -qtA $*"; }
[ "$(psql_pg "-c \"SELECT 1 FROM pg_roles WHERE rolname = 'shp1'\"")" = 1 ] ||
    psql_pg "-c \"CREATE ROLE shp1 LOGIN PASSWORD 'shp1'\""
if [ "$(psql_pg "-c \"SELECT 1 FROM pg_database WHERE datname = 'Detail'\"")" != 1 ]; then
    psql_pg "-c 'CREATE DATABASE \"Detail\" OWNER shp1'"
    PGPASSWORD=shp1 psql -v ON_ERROR_STOP=1 -q -h localhost -U shp1 -d Detail -f "$here/sqlserver/schema.sql"
fi

# SQL Server stand-in
if ! listening 1433; then
    dotnet build "$here/sqlserver/sqlserver.vbproj" -nologo -v q -o "$run/sqlserver" >/dev/null
    nohup dotnet "$run/sqlserver/sqlserver.dll" 1433 >"$run/sqlserver.log" 2>&1 &
fi
wait_for 1433

# sshd with internal-sftp
if ! listening 2222; then
    id shp1ftp >/dev/null 2>&1 || useradd -m shp1ftp
    echo 'shp1ftp:shp1ftp' | chpasswd
    install -d -o shp1ftp -g shp1ftp /home/shp1ftp/upload
    [ -f "$run/ssh_host_key" ] || ssh-keygen -q -t ed25519 -N '' -f "$run/ssh_host_key"
    cat >"$run/sshd_config" <<CONF
Port 2222
ListenAddress 127.0.0.1
HostKey $run/ssh_host_key
PidFile $run/sshd.pid
PasswordAuthentication yes
KbdInteractiveAuthentication no
UsePAM no
Subsystem sftp internal-sftp
CONF
    mkdir -p /run/sshd
    nohup /usr/sbin/sshd -D -e -f "$run/sshd_config" >"$run/sshd.log" 2>&1 &
fi
wait_for 2222
