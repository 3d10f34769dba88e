#!/usr/bin/env bash
# Stand-in for the download server: tmp.downloads.example, test.downloads.example and
# downloads.example, for the program and its tests on this machine only; not the real server.
#   stubs/server.sh start       network namespace "getcontent" whose hosts file sends the three
#                               names to 127.0.0.1 (its pings are answered there), a veth pair so
#                               Mono sees a network, and nginx serving a copy of stubs/www over
#                               HTTP (80) and HTTPS (443) with a certificate for the three names
#                               from a CA that Mono trusts for this $HOME (cert-sync --user)
#   stubs/server.sh run CMD...  runs CMD inside the namespace
#   stubs/server.sh stop
# The served copy is /run/getcontent-stub/www: remove scriptFiles/getContent.zip there for a 404.
# /test answers differently on every request while the file /run/getcontent-stub/differ exists.
# /test fails over HTTPS alone while /run/getcontent-stub/no-https-test-on exists.
# Pings go unanswered after `echo 1 > /proc/sys/net/ipv4/icmp_echo_ignore_all` run inside the
# namespace; 0 answers them again.
set -euo pipefail
ns=getcontent
state=/run/getcontent-stub
here=$(cd "$(dirname "$0")" && pwd)

case "${1:-}" in
start)
  "$0" stop
  mkdir -p $state /etc/netns/$ns
  cp -r "$here/www" $state/
  echo "127.0.0.1 localhost tmp.downloads.example test.downloads.example downloads.example" > /etc/netns/$ns/hosts
  ip netns add $ns
  ip -n $ns link set lo up
  ip -n $ns link add veth0 type veth peer name veth1
  ip -n $ns link set veth0 up
  ip -n $ns link set veth1 up
  cd $state
  if [ ! -f ca.pem ]; then
    openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=getcontent stand-in CA" -keyout ca.key -out ca.pem 2>/dev/null
    cert-sync --user ca.pem >/dev/null
  fi
  echo "subjectAltName=DNS:tmp.downloads.example,DNS:test.downloads.example,DNS:downloads.example" > san.ext
  openssl req -newkey rsa:2048 -nodes -subj "/CN=test.downloads.example" -keyout server.key -out server.csr 2>/dev/null
  openssl x509 -req -in server.csr -CA ca.pem -CAkey ca.key -CAcreateserial -days 365 -extfile san.ext -out server.pem 2>/dev/null
  cat > nginx.conf <<EOF
pid $state/nginx.pid;
error_log $state/error.log;
events {}
http {
  access_log off;
  default_type application/octet-stream;
  server {
    listen 80;
    listen 443 ssl;
    ssl_certificate $state/server.pem;
    ssl_certificate_key $state/server.key;
    root $state/www;
    location = /test {
      if (-f $state/differ) { return 200 \$request_id; }
      if (-f $state/no-https-test-\$https) { return 503; }
    }
  }
}
EOF
  ip netns exec $ns nginx -c $state/nginx.conf
  ;;
run)
  shift
  exec ip netns exec $ns "$@"
  ;;
stop)
  if [ -f $state/nginx.pid ]; then kill "$(cat $state/nginx.pid)" 2>/dev/null || true; fi
  ip netns del $ns 2>/dev/null || true
  rm -rf $state/www $state/differ
  ;;
*)
  echo "usage: $0 start | run CMD... | stop" >&2
  exit 2
  ;;
esac
