# Puts the stand-ins of stubs/ in front of RemoteConnect (sourced by start.sh and test.sh): PATH,
# ComSpec, MONO_IOMAP, the NTP setting, the state folder, and the NTP stand-in when it is not running.
STUBS=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
for STUB in NtpServer mstsc; do
  [ "$STUBS/$STUB/bin/Debug/net48/$STUB.exe" -nt "$STUBS/$STUB/$STUB.vb" ] || dotnet build "$STUBS/$STUB/$STUB.vbproj" -v q -nologo >/dev/null
done
# mstsc as a native program: Mono names a process after its executable file
[ "$STUBS/mstsc/bin/mstsc.exe" -nt "$STUBS/mstsc/bin/Debug/net48/mstsc.exe" ] ||
  mkbundle --simple --no-config --machine-config /etc/mono/4.5/machine.config -o "$STUBS/mstsc/bin/mstsc.exe" "$STUBS/mstsc/bin/Debug/net48/mstsc.exe" >/dev/null
export PATH="$STUBS/host:$STUBS/mstsc/bin:$PATH"
export ComSpec="$STUBS/host/cmd"
export MONO_IOMAP=all
export REMOTECONNECT_NTP_SERVER=${REMOTECONNECT_NTP_SERVER:-127.0.0.1}
export REMOTECONNECT_STUB_STATE=${REMOTECONNECT_STUB_STATE:-/tmp/remoteconnect-stubs}
if ! pgrep -f "mono $STUBS/NtpServer/" >/dev/null; then
  nohup mono "$STUBS/NtpServer/bin/Debug/net48/NtpServer.exe" >/dev/null 2>&1 &
  sleep 1
fi
