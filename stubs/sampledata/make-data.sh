#!/bin/sh
# Stands in for the vendor's data delivery: builds a data folder from the sample data set.
# Usage: make-data.sh TARGETDIR
# Writes TARGETDIR/dorsario.db (src/schema.sql plus sampledata.sql, plain SQLite without a
# password; an existing dorsario.db there is replaced) and copies pdf/ and image/ into
# TARGETDIR/pdf and TARGETDIR/image, and docs/ into TARGETDIR. Needs the sqlite3 command.
set -e
if [ $# -ne 1 ]; then
	echo "usage: $0 TARGETDIR" >&2
	exit 2
fi
here=$(cd "$(dirname "$0")" && pwd)
schema="$here/../../src/schema.sql"
target=$1

mkdir -p "$target/pdf" "$target/image"
rm -f "$target/dorsario.db"
cat "$schema" "$here/sampledata.sql" | sqlite3 -bail "$target/dorsario.db"
cp "$here"/pdf/*.pdf "$target/pdf/"
cp "$here"/image/*.jpg "$target/image/"
cp "$here"/docs/*.pdf "$target/"
