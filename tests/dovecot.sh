#!/usr/bin/env bash
# Starts (start) or stops (stop) Dovecot on 127.0.0.1, POP3 on 10110 and IMAP on 10143, with the
# users alice (the mails in tests/mail) and bob (an empty mailbox), both with the password secret.
set -e
dir=${DOVECOT_DIR:-/tmp/comevvavo-dovecot}
[ -f "$dir/dovecot.conf" ] && doveadm -c "$dir/dovecot.conf" stop 2>/dev/null || true
[ "$1" = stop ] && exit 0
rm -rf "$dir"
mkdir -p "$dir/run" "$dir/state" "$dir/bob/Maildir/new" "$dir/bob/Maildir/cur" "$dir/bob/Maildir/tmp" \
    "$dir/alice/Maildir/new" "$dir/alice/Maildir/cur" "$dir/alice/Maildir/tmp"
n=0
for mail in "$(dirname "$0")"/mail/*.eml; do
    n=$((n + 1))
    sed 's/\r*$/\r/' "$mail" > "$dir/alice/Maildir/new/100000000$n.M1P1.test"
done
printf 'alice:{PLAIN}secret::::::\nbob:{PLAIN}secret::::::\n' > "$dir/users"
chown -R mail:mail "$dir/alice" "$dir/bob"
cat > "$dir/dovecot.conf" <<CONF
protocols = pop3 imap
listen = 127.0.0.1
base_dir = $dir/run
state_dir = $dir/state
log_path = $dir/dovecot.log
ssl = no
disable_plaintext_auth = no
auth_mechanisms = plain
first_valid_uid = 0
default_login_user = dovenull
default_internal_user = dovecot
mail_location = maildir:$dir/%u/Maildir
passdb {
  driver = passwd-file
  args = scheme=PLAIN username_format=%u $dir/users
}
userdb {
  driver = static
  args = uid=mail gid=mail home=$dir/%u
}
service pop3-login {
  inet_listener pop3 {
    port = 10110
  }
}
service imap-login {
  inet_listener imap {
    port = 10143
  }
}
CONF
dovecot -c "$dir/dovecot.conf"
