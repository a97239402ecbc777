#!/bin/bash
# Builds the stand-ins (libwinstub.so, the setup/MsiExec stand-in) and packs the sample packages
# of samples/packages into the zip files that samples/sw_updt serves.
set -e
cd "$(dirname "$0")"
bash native/build.sh
dotnet build -v q Setup/Setup.vbproj
cd ../samples/packages
for package in DemoEditor:tools DemoViewer:tools DemoSuite:tools SolmeFen:tsm DemoDevice:drivers; do
  name=${package%%:*}; zipFile=../sw_updt/${package##*:}/$name.zip
  rm -f "$zipFile"
  if [ "$name" = DemoDevice ]; then (cd DemoDevice && zip -qr "../$zipFile" DemoDevice); continue; fi
  mkdir -p "/tmp/$name/$name" && cp "$name/package.ini" ../../stubs/Setup/bin/Debug/net48/Setup.exe "/tmp/$name/$name/"
  if [ "$name" = SolmeFen ]; then (cd "/tmp/$name/$name" && zip -qr "$OLDPWD/$zipFile" .); else (cd "/tmp/$name" && zip -qr "$OLDPWD/$zipFile" "$name"); fi
done
