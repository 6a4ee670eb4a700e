#!/usr/bin/env bash
# Starts the stand-ins (SQL Server on 127.0.0.1:14330 with the schema and the example data, the
# backup service, the SMS gateway), puts the program stand-ins beside MainMenu.exe and starts the
# program from its folder. Everything started here stops when the program ends.
set -euo pipefail
cd "$(dirname "$0")/.."
root=$(pwd)
dotnet build MainMenu.sln -nologo -v q -clp:ErrorsOnly
export MONO_IOMAP=all
data=${TRENDS_DATA:-$HOME/.trends-example}
bin=$root/src/bin/Debug/net48
mkdir -p "$data/backup"
trap 'kill $(jobs -p) 2>/dev/null' EXIT
mono stubs/SqlServer/bin/Debug/net48/SqlServer.exe --port 14330 --data "$data" \
    --load CYBELIOService=stubs/SqlServer/CYBELIOService.sql \
    --load TrendsSQL=src/Database/Trends.sql --load TrendsSQL=src/Database/Example.sql &
until (echo > /dev/tcp/127.0.0.1/14330) 2>/dev/null; do sleep 0.2; done
mono stubs/BackupService/bin/Debug/net48/BackupService.exe --server 127.0.0.1,14330 --data "$data" --backup "$data/backup" &
mono stubs/SmsGateway/bin/Debug/net48/SmsGateway.exe 14350 "$data/sms.log" &
for p in Trends UpdateClient ServerClient Explorer; do cp stubs/Programs/$p/bin/Debug/net48/*.exe "$bin/"; done
[ -f "$bin/Trends.settings.xml" ] || cat > "$bin/Trends.settings.xml" <<XML
<Settings><App name="Trends"><Section name="Settings"><Key name="SMSGateway">http://127.0.0.1:14350/</Key></Section></App></Settings>
XML
cd "$bin"
mono MainMenu.exe "$@" || true
# A self-update restarts the program through the launcher; the stand-ins serve it until it ends.
while pgrep -f "$bin.(Trends|MainMenu)\.exe" >/dev/null; do sleep 1; done
