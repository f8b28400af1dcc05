#!/bin/bash
# The README's test command: builds every part (build.sh), then runs the C# and VB tests under Mono
# and Xvfb. The editor's tests run apart, with what its start sets: MONO_IOMAP=all, under which the
# other parts' files with backslashes in their names could not be read, and stubs/ on PATH.
set -e -o pipefail
cd "$(dirname "$0")"
./build.sh
dotnet build tests/CsTests -nologo -v quiet
dotnet build tests/VbTests -nologo -v quiet
runner=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
xvfb-run -a mono "$runner" tests/CsTests/bin/Debug/net48/CsTests.dll tests/VbTests/bin/Debug/net48/VbTests.dll \
  -noshadow -parallel none -noclass VbTests.EditorTests
MONO_IOMAP=all PATH=$PWD/stubs:$PATH xvfb-run -a mono "$runner" tests/VbTests/bin/Debug/net48/VbTests.dll \
  -noshadow -parallel none -class VbTests.EditorTests
