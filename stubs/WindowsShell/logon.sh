#!/bin/sh
# Stand-in for what Windows does at logon with the Startup folder: start each shortcut in it (the
# shortcut files that the WSH stand-in, WshShell.cs, writes), .exe targets under Mono.
#   logon.sh STARTUP_FOLDER
for lnk in "$1"/*.lnk; do
  [ -f "$lnk" ] || continue
  target="$(sed -n 's/^TargetPath=//p' "$lnk" | tr '\\' /)"
  dir="$(sed -n 's/^WorkingDirectory=//p' "$lnk" | tr '\\' /)"
  case "$target" in
    *.exe) (cd "${dir:-.}" && MONO_IOMAP=all mono "$target" &) ;;
    *) (cd "${dir:-.}" && "$target" &) ;;
  esac
done
