#!/bin/bash
# Starts a part as the README says, after ./build.sh:
#   ./start.sh NNN            the program of part NNN
#   ./start.sh NNN FILE.exe   the .exe that generator NNN wrote (006-008, 011-015)
#   ./start.sh 004 SOURCE     the tokenizer example on a source file
# Each part runs in out/NNN, where the folders and files its code names by fixed paths are made
# first. Windows paths are plain names there: 'D:\Code\misanix\' is one folder, so arit.exe lands at
# out/006/D:\Code\misanix\/arit.exe. Programs that need a display run under xvfb-run when none is set.
set -e
here=$PWD
root=$(cd "$(dirname "$0")" && pwd)
part=$1
shift
mkdir -p "$root/out/$part"
cd "$root/out/$part"
exe=$(echo "$root/${part}"_*/src/bin/Debug/net48/*.exe)
gui=
# 002, and what 011 and 013 write, put a file on the user's Desktop: under Mono that is
# XDG_DESKTOP_DIR, here out/NNN/Desktop.
case $part in 002|011|013) mkdir -p Desktop; export XDG_DESKTOP_DIR=$PWD/Desktop ;; esac
case $part in
  002) gui=1 ;;
  004)
    exe=$root/004_tokenizerParser/example/bin/Debug/net48/Example.exe
    [[ $1 = /* ]] || set -- "$here/$1" ;;
  005)
    # The editor: Build starts welvera.NET_Compiler.exe from this folder, the VB Editor's Build
    # runs stubs/vbnc from PATH, MONO_IOMAP lets paths typed with backslashes work, and fonts.conf
    # gives "Lucida Console" a fixed-width font.
    cp "$root/stubs/welvera.NET_Compiler/bin/Debug/net48/welvera.NET_Compiler.exe" .
    export PATH=$root/stubs:$PATH MONO_IOMAP=all FONTCONFIG_FILE=$root/005_welveraNETEditor/src/fonts.conf
    gui=1 ;;
  006|008) mkdir -p 'D:\Code\misanix\' ;;
  007|015) mkdir -p 'D:\Code\iconnet\' ;;
  009) mkdir -p 'E:\Code\dylannet\compiler\' ;;
  010) mkdir -p 'E:\Code\lordeto\compiler\' ;;
  011) mkdir -p 'D:\Code\iconnet\'; [ -n "$1" ] && gui=1 ;;
  012|013) mkdir -p 'D:\Code\dylannet\' ;;
  014)
    mkdir -p 'D:\Code\lordeto\'
    cp "$root/017_part/src/programming-xml.xml" 'D:\Code\lordeto\programming-xml.xml' ;;
  017) cp "$root/017_part/src/programming-xml.xml" 'D:\Code\dylannet\programming-xml.xml' ;;
esac
if [ "$part" != 004 ] && [ -n "$1" ]; then
  exe=$(echo *"/$1")
  shift
fi
if [ -n "$gui" ] && [ -z "$DISPLAY" ]; then
  exec xvfb-run -a mono "$exe" "$@"
fi
exec mono "$exe" "$@"
