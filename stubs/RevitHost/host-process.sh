#!/bin/sh
# STAND-IN FOR THE HOST (Autodesk Revit): the host's process is Revit.exe, with RevitAPI.dll and
# RevitAPIUI.dll beside it, and the add-ins compile code against those at run time. Here that
# process is a copy of mono named Revit.exe in the folder given, with a `mono` beside it that
# starts it (put the folder first on PATH and a test host runs as that process too). The host
# machine's registry holds .NET Framework 4.8's key (NDP\v4\Full, Release 528040): a Mono
# registry beside Revit.exe.
set -e
m=$(readlink -f "$(command -v mono-sgen || command -v mono)")
cmp -s "$m" "$1/Revit.exe" || cp "$m" "$1/Revit.exe"
printf '#!/bin/sh\nexport MONO_REGISTRY_PATH="${MONO_REGISTRY_PATH:-$(dirname "$0")/registry}"\nexec "$(dirname "$0")/Revit.exe" "$@"\n' > "$1/mono"
k="$1/registry/LocalMachine/software/microsoft/net framework setup/ndp/v4/full"
mkdir -p "$k"
printf '<values>\n<value name="Release" type="int">528040</value>\n</values>\n' > "$k/values.xml"
chmod +x "$1/mono"
