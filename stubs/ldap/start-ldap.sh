#!/usr/bin/env bash
# Stand-in for an Active Directory domain: starts OpenLDAP's slapd (Debian packages slapd,
# ldap-utils) on localhost, port 389, with the domain psp.local (DC=psp,DC=local) and a few
# computer objects in OUs, for the computer picker (FormADComputer) to search. The computer
# objects carry the attributes its search reads (objectCategory=Computer, cn); the root entry of
# the server names the domain in distinguishedName, as a domain controller's domain object does
# for "LDAP://<server>". Usage: start-ldap.sh [folder] (default /tmp/psp-ldap: the port is one
# for the machine); run again with the same folder, it stops the directory it started and starts
# afresh.
set -euo pipefail
dir=${1:-/tmp/psp-ldap}
mkdir -p "$dir"
pid=$(cat "$dir/slapd.pid" 2>/dev/null || true)
if [[ -n $pid ]] && kill "$pid" 2>/dev/null; then
  for _ in $(seq 50); do kill -0 "$pid" 2>/dev/null || break; sleep 0.1; done
fi
rm -rf "$dir/db" && mkdir -p "$dir/db"

# The computer class and the attributes the search uses, under Active Directory's object
# identifiers.
cat > "$dir/ad.schema" <<'SCHEMA'
attributetype ( 1.2.840.113556.1.4.782 NAME 'objectCategory' EQUALITY caseIgnoreMatch SUBSTR caseIgnoreSubstringsMatch SYNTAX 1.3.6.1.4.1.1466.115.121.1.15 SINGLE-VALUE )
attributetype ( 1.2.840.113556.1.4.619 NAME 'dNSHostName' EQUALITY caseIgnoreMatch SYNTAX 1.3.6.1.4.1.1466.115.121.1.15 SINGLE-VALUE )
objectclass ( 1.2.840.113556.1.3.30 NAME 'computer' SUP top STRUCTURAL MUST cn MAY ( objectCategory $ dNSHostName $ description ) )
SCHEMA

cat > "$dir/rootdse.ldif" <<'LDIF'
dn:
distinguishedName: DC=psp,DC=local
LDIF

cat > "$dir/slapd.conf" <<CONF
include /etc/ldap/schema/core.schema
include /etc/ldap/schema/cosine.schema
include $dir/ad.schema
modulepath /usr/lib/ldap
moduleload back_mdb
pidfile $dir/slapd.pid
rootDSE $dir/rootdse.ldif
database mdb
suffix "DC=psp,DC=local"
rootdn "CN=admin,DC=psp,DC=local"
rootpw admin
directory $dir/db
access to * by * read
CONF

{
  printf 'dn: DC=psp,DC=local\nobjectClass: top\nobjectClass: dcObject\nobjectClass: organization\ndc: psp\no: psp.local\n\n'
  for ou in "OU=Servers" "OU=Workstations" "OU=Sales,OU=Workstations"; do
    printf 'dn: %s,DC=psp,DC=local\nobjectClass: top\nobjectClass: organizationalUnit\nou: %s\n\n' "$ou" "$(sed 's/^OU=\([^,]*\).*/\1/' <<<"$ou")"
  done
  for pc in "SRV-WEB01,OU=Servers" "SRV-SQL01,OU=Servers" "PC-HELP01,OU=Workstations" "PC-SALES01,OU=Sales,OU=Workstations" "PC-SALES02,OU=Sales,OU=Workstations"; do
    cn=${pc%%,*}
    printf 'dn: CN=%s,DC=psp,DC=local\nobjectClass: top\nobjectClass: computer\ncn: %s\nobjectCategory: Computer\ndNSHostName: %s.psp.local\n\n' "$pc" "$cn" "${cn,,}"
  done
} > "$dir/domain.ldif"
slapadd -q -f "$dir/slapd.conf" -l "$dir/domain.ldif"
slapd -f "$dir/slapd.conf" -h "ldap://localhost:389/"
for _ in $(seq 50); do
  ldapsearch -x -H ldap://localhost:389 -b "DC=psp,DC=local" -s base dn >/dev/null 2>&1 && exit 0
  sleep 0.1
done
echo "slapd did not answer on localhost:389" >&2
exit 1
