#!/usr/bin/env bash
# Starts a program of the product under Mono, as the README says:
#   bash start.sh analyst [switches]      the Analyst Edition (e.g. /TaskSet:Name /TaskFile:file.xml, /P:log)
#   bash start.sh visio-host [commands]   the Mapping Edition add-in inside the VISIO.exe host example
#   bash start.sh service | deadletter-service   a Visio offloading service under mono-service (stop: kill the pid
#                                         in /tmp/<ServiceName>.lock); bash start.sh azurefiles PORT FOLDER
# It builds what is not built, points the registry (kept in files by Mono) at the shipped templates as an install
# would, and runs under Xvfb when there is no display.
set -e
cd "$(dirname "$0")"
here="$(pwd)"
export MONO_IOMAP=all
export PATH="$here/stubs/Opener:$PATH"   # the desktop opener stand-in (xdg-open)
aebin="$here/Renvarex.ProcessNavigator.AnalystEdition/bin/Debug/net48"
hostbin="$here/stubs/VisioHost/bin/Debug/net48"
afbin="$here/stubs/AzureFiles/bin/Debug/net48"
[ -f "$aebin/Renvarex.ProcessNavigator.AnalystEdition.exe" ] && [ -f "$hostbin/VISIO.exe" ] && [ -f "$afbin/AzureFilesServer.exe" ] || dotnet build build.proj -nologo -v:q -clp:ErrorsOnly
# The installation folder (templates and stencils below it) and Visio 2013 or later registered for drawings.
# Each key is closed (written at once): csharp can crash at exit while a registry write is still pending.
csharp -e "using (var k = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@\"SOFTWARE\\Renvarex\\Process Navigator\")) k.SetValue(\"Installation Folder\", \"$aebin\"); using (var k = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(\".vsd\")) k.SetValue(\"\", \"Visio.Drawing.15\"); using (var k = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(@\"Visio.Drawing\\CurVer\")) k.SetValue(\"\", \"Visio.Drawing.15\");"
# The Mapping Edition add-in registered for Visio to load at start-up, as its install registers it.
csharp -e "using (var k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@\"Software\\Microsoft\\Visio\\Addins\\trMEWrapper_Net.Connect\")) { k.SetValue(\"LoadBehavior\", 3); k.SetValue(\"FriendlyName\", \"Process Navigator Mapping Edition\"); k.SetValue(\"Description\", \"Process Navigator Mapping Edition\"); }"
run() { if [ -n "$DISPLAY" ]; then mono "$@"; else xvfb-run -a -s "-screen 0 1280x1024x24" mono "$@"; fi; }
what="$1"; shift || true
case "$what" in
  analyst) run "$aebin/Renvarex.ProcessNavigator.AnalystEdition.exe" "$@" ;;
  visio-host)
    # Trust access to the VBA project model, as a Visio user does for the add-in (Visio 15.0 is what the stand-in reports).
    csharp -e "using (var k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@\"Software\\Microsoft\\Office\\15.0\\Visio\\Security\")) k.SetValue(\"AccessVBOM\", 1);"
    run "$hostbin/VISIO.exe" "$@" ;;
  service|deadletter-service)
    name=VisioOffloadingService; switch=/VISIOOFFLOADINGSERVICE
    [ "$what" = deadletter-service ] && name=VisioOffloadingDeadletterService && switch=/VISIOOFFLOADINGDEADLETTERSERVICE
    # mono-service reads <exe>.config (App.config of 001: the Service Bus stand-in's folder and topics) from -d:
    run_service() { mono-service --no-daemon "-l:/tmp/$name.lock" "-d:$aebin" Renvarex.ProcessNavigator.AnalystEdition.exe $switch; }
    if [ -n "$DISPLAY" ]; then run_service; else xvfb-run -a bash -c "$(declare -f run_service); name=$name switch=$switch aebin='$aebin' run_service"; fi ;;
  azurefiles) mono "$afbin/AzureFilesServer.exe" "$@" ;;
  *) sed -n 2,6p "$0"; exit 2 ;;
esac
