#!/bin/sh
# Stand-in for the Windows programs that 026's service calls (regsvr32.exe, regasm.exe of .NET
# v2 and v4, net): not those programs. Each call is logged as its path and its arguments, one per
# bracket, to $WINDOWS_COMMANDS_LOG (default: data/windows-commands.log), and answers success.
log=${WINDOWS_COMMANDS_LOG:-$(dirname "$(readlink -f "$0")")/../../data/windows-commands.log}
line="$0"
for a in "$@"; do line="$line [$a]"; done
printf '%s\n' "$line" >> "$log"
exit 0
