#!/usr/bin/env bash
# Builds RenveLin and starts it under Mono, beside the stand-in servers of stubs/ (see README).
# Without a DISPLAY it starts Xvfb (:99) and trayer, so the tray icon and its menu show there.
set -euo pipefail
cd "$(dirname "$0")"
port=${STUB_PORT:-18080}
run=$PWD/run

dotnet build src/RenveLin.vbproj -nologo -v q -o "$run/app"
dotnet build stubs/OrcaStubServer/OrcaStubServer.vbproj -nologo -v q -o "$run/stub"
dotnet build stubs/RenveLinPatchUpdate/RenveLinPatchUpdate.vbproj -nologo -v q -o "$run/patch"

# The update check reads its download folder from the program's configuration file.
sed -i "s#https://updates.example/download/orcapusher/#http://127.0.0.1:$port/download/orcapusher/#" "$run/app/RenveLin.exe.config"
# renveLinAppPath C:\Quarirel\RenveLin\ is, with MONO_IOMAP=all, this folder below the working directory.
mkdir -p "$run/app/C:/Quarirel/RenveLin"
install -m 755 "$run/patch/RenveLinPatchUpdate.exe" "$run/app/C:/Quarirel/RenveLin/"

pids=()
trap 'kill "${pids[@]}" 2>/dev/null || true' EXIT
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :99 -screen 0 1280x800x24 & pids+=($!)
  export DISPLAY=:99
  sleep 1
  trayer --edge bottom --align right --widthtype pixel --width 120 --heighttype pixel --height 24 & pids+=($!)
fi
mono "$run/stub/OrcaStubServer.exe" "$port" "$PWD/stubs/download" & pids+=($!)

cat <<TEXT
Options dialog (オプション設定):
  ORCA接続URL      ws://127.0.0.1:$port/ws
  AHISサーバーURL  http://127.0.0.1:$port/BELLATRA/
  AHISログイン端末ID  any number, e.g. 1
Send a patient_infomation event:
  curl "http://127.0.0.1:$port/push?id=00012&name=%E5%B1%B1%E7%94%B0"
TEXT
cd "$run/app"
MONO_IOMAP=all mono RenveLin.exe
