#!/usr/bin/env bash
# テスト実行: 足りないパッケージを入れ、テスト用のサーバ（MariaDB / PostgreSQL / sshd）を
# ループバックで起動して dotnet test を実行し、起動したものを止める。
set -u
cd "$(dirname "$0")/.."
ROOT=$(pwd)
WORK=${DD_TEST_WORK:-/tmp/dd-test-services}

need=""
for p in mono-complete xvfb mariadb-server postgresql openssh-server sqlite3 libsqlite3-0; do
  dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null || exit 1
fi

export DD_DB_USER=ddtest DD_DB_PASSWORD=ddtest_pw DD_DB_NAME=ddtest
export DD_MYSQL_PORT=${DD_MYSQL_PORT:-33306} DD_PG_PORT=${DD_PG_PORT:-55432}
rm -rf "$WORK"; mkdir -p "$WORK"; chmod 755 "$WORK"
pids=""
cleanup() {
  [ -f "$WORK/pg/postmaster.pid" ] && runuser -u postgres -- /usr/lib/postgresql/*/bin/pg_ctl -D "$WORK/pg" -m fast stop >/dev/null 2>&1
  for p in $pids; do kill "$p" 2>/dev/null; done
  wait 2>/dev/null
  userdel "$DD_SSH_USER" 2>/dev/null
}
trap cleanup EXIT

# MariaDB
mariadb-install-db --no-defaults --user=root --datadir="$WORK/mysql" --auth-root-authentication-method=normal >/dev/null 2>&1
mariadbd --no-defaults --user=root --datadir="$WORK/mysql" --socket="$WORK/mysql.sock" \
  --port="$DD_MYSQL_PORT" --bind-address=127.0.0.1 --skip-log-bin >"$WORK/mysql.log" 2>&1 &
pids="$pids $!"
for i in $(seq 60); do mariadb -uroot --socket="$WORK/mysql.sock" -e "select 1" >/dev/null 2>&1 && break; sleep 1; done
mariadb -uroot --socket="$WORK/mysql.sock" <<SQL
CREATE DATABASE $DD_DB_NAME;
CREATE USER '$DD_DB_USER'@'%' IDENTIFIED BY '$DD_DB_PASSWORD';
CREATE USER '$DD_DB_USER'@'localhost' IDENTIFIED BY '$DD_DB_PASSWORD';
GRANT ALL ON $DD_DB_NAME.* TO '$DD_DB_USER'@'%';
GRANT ALL ON $DD_DB_NAME.* TO '$DD_DB_USER'@'localhost';
GRANT PROCESS ON *.* TO '$DD_DB_USER'@'%';
GRANT PROCESS ON *.* TO '$DD_DB_USER'@'localhost';
SQL

# PostgreSQL
PGBIN=$(ls -d /usr/lib/postgresql/*/bin | tail -1)
mkdir -p "$WORK/pg" && chown postgres "$WORK/pg"
runuser -u postgres -- "$PGBIN/initdb" -D "$WORK/pg" -U postgres --auth-local=trust --auth-host=scram-sha-256 >/dev/null
runuser -u postgres -- "$PGBIN/pg_ctl" -D "$WORK/pg" -l "$WORK/pg/server.log" -w \
  -o "-p $DD_PG_PORT -k $WORK/pg -c listen_addresses=127.0.0.1" start >/dev/null
runuser -u postgres -- psql -q -h "$WORK/pg" -p "$DD_PG_PORT" -U postgres <<SQL
CREATE USER $DD_DB_USER PASSWORD '$DD_DB_PASSWORD';
CREATE DATABASE $DD_DB_NAME OWNER $DD_DB_USER;
SQL

# sshd（SSH.NET は 22 番に接続する）: 専用の設定・ホスト鍵とログインユーザー（パスワードと鍵）
export DD_SSH_USER=ddssh DD_SSH_PASSWORD=ddssh_pw DD_SSH_KEY=$WORK/ssh/id_ed25519 DD_SSH_KEY_PASSPHRASE=ddssh_key_pw
export DD_SSH_LOG=$WORK/ssh/sshd.log
mkdir -p "$WORK/ssh" /run/sshd
id "$DD_SSH_USER" >/dev/null 2>&1 || useradd -M -d "$WORK/ssh" -s /usr/sbin/nologin "$DD_SSH_USER"
echo "$DD_SSH_USER:$DD_SSH_PASSWORD" | chpasswd
# 鍵は SSH.NET 2020.0.2 が読める形（Mono では ECDSA 不可、OpenSSH 形式の暗号化は aes256-cbc のみ）
ssh-keygen -q -t ed25519 -N '' -f "$WORK/ssh/host_ed25519"
ssh-keygen -q -t ed25519 -Z aes256-cbc -N "$DD_SSH_KEY_PASSPHRASE" -f "$DD_SSH_KEY"
cp "$DD_SSH_KEY.pub" "$WORK/ssh/authorized_keys" && chmod 644 "$WORK/ssh/authorized_keys"
cat >"$WORK/ssh/sshd_config" <<CONF
ListenAddress 127.0.0.1:22
HostKey $WORK/ssh/host_ed25519
PidFile $WORK/ssh/sshd.pid
AuthorizedKeysFile $WORK/ssh/authorized_keys
StrictModes no
AllowUsers $DD_SSH_USER
AllowTcpForwarding local
LogLevel DEBUG1
CONF
/usr/sbin/sshd -D -f "$WORK/ssh/sshd_config" -E "$DD_SSH_LOG" &
pids="$pids $!"

# 画面用の仮想ディスプレイ
Xvfb :${DD_DISPLAY:-97} -screen 0 1280x1024x24 >/dev/null 2>&1 &
pids="$pids $!"
export DISPLAY=:${DD_DISPLAY:-97} MONO_IOMAP=all

dotnet test tests/DatabaseDefine.Tests.vbproj "$@"
