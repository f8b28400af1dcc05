#!/bin/bash
# Builds every part (see README.md). 009 and 010 are run as they are built: they write
# tokenizer.AST.dll and tokenizer.Lexer.dll, which are copied to lib/, where 010, 004 and the
# tests reference them.
set -e -o pipefail
cd "$(dirname "$0")"
build() {
  echo "build $1"
  dotnet build "$1" -nologo -v quiet | { grep -Ev '^(Build succeeded\.| +0 (Warning|Error)\(s\)|Time Elapsed .*|)$' || true; }
}
for part in 001_part 002_part 003_part 006_part 007_part 008_part 011_part 012_My 013_part 014_part \
            015_part 016_part 017_part 018_part 009_part; do
  build $part/src
done
mkdir -p lib
./start.sh 009
cp 'out/009/E:\Code\dylannet\compiler\/tokenizer.AST.dll' lib/
build 010_part/src
./start.sh 010
cp 'out/010/E:\Code\lordeto\compiler\/tokenizer.Lexer.dll' lib/
build 004_tokenizerParser/example
build stubs/welvera.NET_Compiler
build 005_welveraNETEditor/src
