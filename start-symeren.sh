#!/usr/bin/env bash
# Starts the main program as its users do, `srk.exe HIGER` from its output folder, under Xvfb with the
# culture ja-JP, after starting the vendor-server stand-in (stubs/SymerenBackend) on 127.0.0.1:5091
# and pointing the program's VendorServer setting at it. The stand-in stops when the program ends.
set -u
cd "$(dirname "$0")"
dotnet build Symeren/App.vbproj -v q -nologo -clp:ErrorsOnly || exit 1
dotnet build stubs/SymerenBackend -v q -nologo -clp:ErrorsOnly || exit 1
data=${SYMEREN_DATA:-/tmp/symeren-data}
dotnet stubs/SymerenBackend/bin/Debug/net10.0/SymerenBackend.dll --data "$data" &
backend=$!
mkdir -p "$data/ftp/ftp.tool-portal.example/www/symeren/user_database"
/usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 2121 -w -u YOUR_FTP_USER -P YOUR_FTP_PASSWORD -d "$data/ftp" 2>>"$data/ftp.log" &
ftp=$!
trap 'kill $backend $ftp 2>/dev/null' EXIT
cd Symeren/bin/Debug/net48 || exit 1
sed -i 's#key="VendorServer" value="[^"]*"#key="VendorServer" value="http://127.0.0.1:5091/"#' srk.exe.config
sed -i 's#key="VendorFtpServer" value="[^"]*"#key="VendorFtpServer" value="ftp://127.0.0.1:2121/"#' srk.exe.config
LANG=ja_JP.UTF-8 MONO_IOMAP=all xvfb-run -a mono srk.exe HIGER
