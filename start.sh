#!/bin/bash
# Opens an add-on in the IE stand-in: ./start.sh easythix [url]  or  ./start.sh zalvitor [url]
# (zalvitor also gets its web-service stand-in, which the host's configuration file points it at).
set -e
cd "$(dirname "$0")"
case "$1" in
  easythix) addon=002_EasyTHIX/src/bin/Debug/net48/EasyTHIX.dll ;;
  zalvitor) addon=003_zalvitor/src/bin/Debug/net48/zalvitor.dll ;;
  *) echo "usage: $0 easythix|zalvitor [url]" >&2; exit 2 ;;
esac
host=stubs/IEHost/bin/Debug/net48/IEHost.exe
[ -f "$host" ] && [ -f "$addon" ] || ./build.sh
# BROWSER: xdg-open's browser for local pages when the desktop names none.
export PATH="$PWD/stubs/bin:$PATH" MONO_IOMAP=all IEHOST_ADDON="$PWD/$addon" BROWSER="${BROWSER:-iexplore}"
# %LOCALAPPDATA%Low as Mono places it.
mkdir -p "${XDG_DATA_HOME:-$HOME/.local/share}Low"
if [ "$1" = zalvitor ]; then
  port=$(python3 -c 'import socket; s=socket.socket(); s.bind(("127.0.0.1", 0)); print(s.getsockname()[1])')
  python3 stubs/zalvitor-service/zalvitor_service.py "$port" &
  service=$!
  trap 'kill $service' EXIT
  cat > "$host.config" <<CONFIG
<?xml version="1.0" encoding="utf-8"?>
<configuration>
  <configSections>
    <sectionGroup name="applicationSettings" type="System.Configuration.ApplicationSettingsGroup, System, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089">
      <section name="zalvitor.My.MySettings" type="System.Configuration.ClientSettingsSection, System, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089" requirePermission="false" />
    </sectionGroup>
  </configSections>
  <startup><supportedRuntime version="v4.0" sku=".NETFramework,Version=v4.8" /></startup>
  <applicationSettings>
    <zalvitor.My.MySettings>
      <setting name="zalvitor_ws_zalvitor" serializeAs="String">
        <value>http://127.0.0.1:$port/services/zalvitor.php</value>
      </setting>
    </zalvitor.My.MySettings>
  </applicationSettings>
</configuration>
CONFIG
fi
mono "$host" "$PWD/$addon" ${2:+"$2"}
