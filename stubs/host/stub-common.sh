# Shared part of the stand-ins for the Windows host (stubs/host): the state folder and the record of calls.
# REMOTECONNECT_STUB_STATE holds phonebook/ (VPN entries), connected (the dialled entry),
# office/<host>/... (the office network's folders), credentials/ (stored credentials) and calls.log.
STATE=${REMOTECONNECT_STUB_STATE:-/tmp/remoteconnect-stubs}
HERE=$(cd "$(dirname "$0")" && pwd)
mkdir -p "$STATE/phonebook" "$STATE/office" "$STATE/credentials"
record() { echo "$*" >> "$STATE/calls.log"; }
# \\host\share\folder (Mono may hand it on with one leading backslash) -> /host/share/folder
unc2path() { local p="${1//\\//}"; echo "/${p#"${p%%[!/]*}"}"; }
