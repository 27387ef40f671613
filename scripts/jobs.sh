#!/usr/bin/env bash
# Runs the job manager's jobs once in the console (sends the queued mail into .run/mail, delivers
# the queued linkbacks, synchronizes the enabled feeds): builds it if needed, starts the private
# database and writes the absolute paths of the web root and the mail folder into its config.
set -euo pipefail
cd "$(dirname "$0")/.."
root=$PWD
bin=$root/001_SysazoIncentive/src/bin/Debug/net48
[ -f "$bin/IncentiveJobManager.exe" ] || dotnet build 001_SysazoIncentive/src/SysazoIncentive.vbproj -v q -nologo
bash scripts/db.sh
mkdir -p "$root/.run/mail"
sed -i -e "s|key=\"incentivepath\" value=\"[^\"]*\"|key=\"incentivepath\" value=\"$root/004_SysazoIncentiveWebSite/src\"|" \
  -e "s|pickupDirectoryLocation=\"[^\"]*\"|pickupDirectoryLocation=\"$root/.run/mail\"|" "$bin/IncentiveJobManager.exe.config"
cd "$bin"
MONO_IOMAP=all exec mono IncentiveJobManager.exe -cmd
