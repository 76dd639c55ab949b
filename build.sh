#!/bin/bash
# Builds every part, the stand-ins in stubs/ and the tests, then runs all the tests under Mono.
# Needs an X display (DISPLAY); the tests keep Mono's registry in a fresh HOME of their own.
set -e
cd "$(dirname "$0")"
dotnet build Suite.slnx -v q -nologo
out=bin/Debug/net48
for lib in kernel32:a shell32:TrayFolder user32:TrayFolder; do
  name=${lib%%:*}
  gcc -shared -fPIC -O2 -o stubs/native/lib$name.so stubs/native/$name.c -lX11
  for dir in ${lib#*:}/src tests/VbTests; do cp stubs/native/lib$name.so $dir/$out/; done
done
[ "$1" = "--no-test" ] && exit 0
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: *//')
runner=$packages/xunit.runner.console/2.9.3/tools/net452/xunit.console.exe
HOME=$(mktemp -d) mono "$runner" tests/VbTests/$out/VbTests.exe tests/CsTests/$out/CsTests.dll -parallel none -noshadow
