# Stand-in helper for the 7z.exe and xcopy.exe stand-ins (both sit beside it in the program's
# folder): winpath PATH prints PATH with backslashes turned into slashes; in an absolute path each
# existing part is spelled as it is on disk, matched without regard to case the way Windows
# matches names. Parts not found, and relative paths (names inside an archive), are kept as given.
# winpath_here PATH does the same for a path relative to the current folder (files being added).
winpath() {
  local p="${1//\\//}" out="" comp match base
  [[ "$p" != /* ]] && { printf '%s\n' "$p"; return; }
  out="/"
  IFS='/' read -ra parts <<< "$p"
  for comp in "${parts[@]}"; do
    [ -z "$comp" ] && continue
    base="${out:-.}"
    if [ ! -e "$base/$comp" ] && [ -d "$base" ]; then
      match="$(ls -1A "$base" 2>/dev/null | grep -ixF -- "$comp" | head -n 1)"
      [ -n "$match" ] && comp="$match"
    fi
    if [ -z "$out" ]; then out="$comp"; elif [ "$out" = "/" ]; then out="/$comp"; else out="$out/$comp"; fi
  done
  printf '%s\n' "$out"
}

winpath_here() {
  local p="${1//\\//}" full
  [[ "$p" == /* ]] && { winpath "$p"; return; }
  full="$(winpath "$PWD/$p")"
  if [ -e "$full" ]; then printf '%s\n' "${full#"$PWD"/}"; else printf '%s\n' "$p"; fi
}
