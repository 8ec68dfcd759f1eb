#!/usr/bin/env bash
# Builds BinFileReader, lays run/ with the EEPROM image named as $1 under the name that the program
# opens, starts the device stand-in there (socat: what is written to run/device arrives at
# run/COM19) and runs the program in run/ under Mono. The stand-in stops when the program ends.
set -e
image=$(realpath "$1")
cd "$(dirname "$0")"
dotnet build src -v q -nologo
mkdir -p run
cp "$image" 'run/C:\testfold\reload.eeprom'
cd run
rm -f COM19 device
socat pty,raw,echo=0,link=COM19 pty,raw,echo=0,link=device &
trap "kill $!" EXIT
while [ ! -e COM19 ] || [ ! -e device ]; do sleep 0.1; done
mono ../src/bin/Debug/net48/BinFileReader.exe
