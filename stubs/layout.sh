#!/usr/bin/env bash
# A stand-in for the Windows C: drive, laid out in the folder given (default: this folder), the
# folder that the program runs in. Each folder that TopForm names by a "C:\..." path, and the
# reports' CVS folder, becomes a real folder with "/" for "\", and beside it a symlink named as the
# code names it, backslashes and all: under MONO_IOMAP=all, file streams map the "\" of such a
# relative path, and Directory calls take it as one literal name. The customers folder gets the
# sample customer Sample_Bar, and each folder in it such a symlink too.
set -e
stubs=$(cd "$(dirname "$0")" && pwd)
cd "${1:-.}"
{ grep -o '"C:\\[^"]*[^\\"]"' "$stubs/../src/TopForm.vb" | tr -d '"'; echo 'C:\Fixed Reports\CVS'; } | sort -u | while IFS= read -r win; do
  real=${win//\\//}
  mkdir -p "$real"
  ln -sfn "$real" "$win"
  case "$real" in */customers)
    cp -r "$stubs/Sample_Bar" "$real/"
    for dir in "$real"/*/; do dir=${dir%/}; ln -sfn "$dir" "$win\\${dir##*/}"; done;;
  esac
done
