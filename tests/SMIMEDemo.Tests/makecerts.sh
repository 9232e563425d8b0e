#!/bin/bash
# Test certificates for 009, made once per machine into $1 (default /tmp/smime-certs): a CA
# (into the user's "Root" store), user8 and user9 with their keys (into "MY", and as .pfx files,
# password "secret") and their certificates (into "AddressBook", and as .cer files), and a second
# certificate of user8 (Issued To "user8 old") in "AddressBook" only.
set -e
D=${1:-/tmp/smime-certs}
[ -f "$D/done2" ] && exit 0
mkdir -p "$D" && cd "$D"
# Test certificates of an earlier run whose files are gone would be found first: drop them.
for f in ~/.config/.mono/certs/{My,AddressBook,Trust}/*.cer; do
  openssl x509 -inform der -in "$f" -noout -subject 2>/dev/null | grep -qE "user[89]@security.test|Security Test CA" && rm -f "$f"
done
openssl req -x509 -newkey rsa:2048 -nodes -keyout ca.key -out ca.pem -days 3650 -subj "/CN=Security Test CA" 2>/dev/null
openssl x509 -in ca.pem -outform der -out ca.cer
certmgr -add -c Trust ca.cer | grep -q "1 certificate"
for u in user8 user9; do
  openssl req -newkey rsa:2048 -nodes -keyout $u.key -out $u.csr -subj "/CN=$u/emailAddress=$u@security.test" 2>/dev/null
  printf "subjectAltName=email:$u@security.test\nkeyUsage=digitalSignature,keyEncipherment\nextendedKeyUsage=emailProtection\n" > $u.ext
  openssl x509 -req -in $u.csr -CA ca.pem -CAkey ca.key -CAcreateserial -days 3650 -extfile $u.ext -out $u.pem 2>/dev/null
  openssl x509 -in $u.pem -outform der -out $u.cer
  # Mono's own PKCS#12 reader (certmgr) needs the older 3DES/SHA1 form.
  openssl pkcs12 -export -in $u.pem -inkey $u.key -out $u.pfx -passout pass:secret -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1
  certmgr -importKey -c -p secret My $u.pfx | grep -q "1 key"
  certmgr -add -c My $u.cer | grep -q "1 certificate"
  certmgr -add -c AddressBook $u.cer | grep -q "1 certificate"
done
openssl req -newkey rsa:2048 -nodes -keyout user8old.key -out user8old.csr -subj "/CN=user8 old/emailAddress=user8@security.test" 2>/dev/null
openssl x509 -req -in user8old.csr -CA ca.pem -CAkey ca.key -CAcreateserial -days 3650 -extfile user8.ext -outform der -out user8old.cer 2>/dev/null
certmgr -add -c AddressBook user8old.cer | grep -q "1 certificate"
touch done2
