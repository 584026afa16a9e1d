#!/usr/bin/env bash
# Starts H0596OH 売上売掛CSV取込 on this machine: brings up the stand-ins (PostgreSQL for the Oracle
# server, cups-pdf for the printer), builds the program and runs it under Mono.
# Arguments go to the program: "1" is the unattended run.
set -euo pipefail
cd "$(dirname "$0")"
bash stubs/pg.sh
bash stubs/printer.sh
dotnet build src/CsvImportScreen.vbproj -nologo -v q
cd src/bin/Debug/net48
MONO_IOMAP=all exec mono CsvImportScreen.exe "$@"
