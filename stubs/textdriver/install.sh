#!/bin/bash
# Stand-in for the Windows "Microsoft Text Driver (*.txt; *.csv)" for this project's tests and
# runs on Linux: builds textdriver.c into libzbtext.so beside this script and registers it with
# unixODBC under the driver name the program's connection strings use.
# Needs the Debian packages gcc, unixodbc, unixodbc-dev and odbcinst (the odbcinst tool).
set -euo pipefail
dir="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
name='Microsoft Text Driver (*.txt; *.csv)'

gcc -shared -fPIC -O2 -Wall -o "$dir/libzbtext.so" "$dir/textdriver.c"

# Drop any earlier registration (odbcinst -u lowers a usage count), then install afresh.
for _ in $(seq 20); do
    odbcinst -q -d -n "$name" >/dev/null 2>&1 || break
    odbcinst -u -d -n "$name" >/dev/null 2>&1 || break
done
template="$(mktemp)"
trap 'rm -f "$template"' EXIT
printf '[%s]\nDescription=Stand-in text driver (Schema.ini, tab or ; delimited, ANSI)\nDriver=%s\n' \
    "$name" "$dir/libzbtext.so" >"$template"
odbcinst -i -d -f "$template"
odbcinst -q -d -n "$name"
