#!/bin/sh
# Sample install of the tax program (stand-in: the real program can't be had) with BackupRestore
# in it, where the code looks for it: the folder Belritec19 at the drive root ("/" here) holding
# CF, DBF, DATA, PR, PER, SCHEDULE, the e-file folders and DDM, and the program in
# Belritec19/BackupRestore. The sample files come from this folder; CF/config.19 and
# DBF/name_ndx from stubs/TaxProgram.
#   install.sh [PROGRAM_BUILD_FOLDER]
# Files already installed are kept, so it can be run again without losing a run's data.
set -e
here="$(cd "$(dirname "$0")" && pwd)"
build="${1:-$here/../../002_BackupRestore/src/bin/Debug/net48}"
target=/Belritec19
mkdir -p "$target"
# The setup reader names the folder BELRITEC19; Windows matches names without regard to case.
[ -e /BELRITEC19 ] || ln -s Belritec19 /BELRITEC19
cp -rn "$here/Belritec19/." "$target/"
if [ ! -f "$target/CF/config.19" ]; then
  cp "$here/../TaxProgram/CF/config.19" "$target/CF/"
  # This system has no drive letters: the setup's data path (field at 0, 256 characters) is the
  # install's DATA folder, and its shared drive (field at 4410, 2 characters) is "/." so that the
  # paths built as "<drive>\BELRITEC19\..." start at the root.
  printf '%-256s' "$target/DATA" | dd of="$target/CF/config.19" bs=1 seek=0 conv=notrunc status=none
  printf '%-2s' "/." | dd of="$target/CF/config.19" bs=1 seek=4410 conv=notrunc status=none
fi
cp -n "$here/../TaxProgram/DBF/name_ndx" "$target/DBF/"
mkdir -p "$target/BackupRestore"
# New files replace the old ones (not overwrite them), so a program still running keeps its own.
cp -r --remove-destination "$build/." "$target/BackupRestore/"
