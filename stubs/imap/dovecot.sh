#!/usr/bin/env bash
# Local IMAP server for tests and tries: Debian's dovecot-imapd with a config of its own, on
# 127.0.0.1:${IMAP_PORT:-11143}, plain login (no TLS), user "test" with password "heslo", maildir
# under ${IMAP_DIR:-/tmp/pelmedor-imap}, with the folders INBOX and Done.
#   dovecot.sh start [message.eml ...]   start it and put the given messages into INBOX
#   dovecot.sh stop
set -euo pipefail
DIR=${IMAP_DIR:-/tmp/pelmedor-imap}
PORT=${IMAP_PORT:-11143}
CONF=$DIR/dovecot.conf

case "${1:-}" in
start)
  shift
  [ -f "$CONF" ] && /usr/sbin/dovecot -c "$CONF" stop 2>/dev/null || true
  rm -rf "$DIR"
  mkdir -p "$DIR/run" "$DIR/state" "$DIR"/mail/test/{new,cur,tmp} "$DIR"/mail/test/.Done/{new,cur,tmp}
  echo "test:{PLAIN}heslo" > "$DIR/passwd"
  cat > "$CONF" <<CONF
protocols = imap
listen = 127.0.0.1
base_dir = $DIR/run
state_dir = $DIR/state
log_path = $DIR/dovecot.log
ssl = no
disable_plaintext_auth = no
auth_mechanisms = plain login
first_valid_uid = 8
mail_location = maildir:$DIR/mail/%u
passdb {
  driver = passwd-file
  args = scheme=PLAIN username_format=%u $DIR/passwd
}
userdb {
  driver = static
  args = uid=mail gid=mail home=$DIR/mail/%u
}
service imap-login {
  inet_listener imap {
    address = 127.0.0.1
    port = $PORT
  }
  inet_listener imaps {
    port = 0
  }
}
service stats {
  unix_listener stats-reader {
    mode = 0666
  }
  unix_listener stats-writer {
    mode = 0666
  }
}
namespace inbox {
  inbox = yes
  separator = /
}
CONF
  i=0
  for eml in "$@"; do
    i=$((i + 1))
    cp "$eml" "$DIR/mail/test/new/$(date +%s).$i.local"
  done
  chown -R mail:mail "$DIR/mail"
  /usr/sbin/dovecot -c "$CONF"
  for _ in $(seq 50); do
    (exec 3<>/dev/tcp/127.0.0.1/$PORT) 2>/dev/null && exit 0
    sleep 0.1
  done
  echo "dovecot did not start; see $DIR/dovecot.log" >&2
  exit 1
  ;;
stop)
  [ -f "$CONF" ] && /usr/sbin/dovecot -c "$CONF" stop || true
  ;;
*)
  echo "usage: $0 start [message.eml ...] | stop" >&2
  exit 2
  ;;
esac
