#!/bin/bash
# Builds every part and runs every test; the tests start the parts they visit with start.sh.
cd "$(dirname "$0")"
status=0
for part in 00*/src; do dotnet build "$part" -nologo -v q || status=1; done
dotnet test tests/VbTests || status=1
dotnet test tests/CsTests || status=1
exit $status
