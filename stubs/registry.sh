#!/bin/bash
# Stand-in for the Windows registry: fills HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion in Mono's
# file registry (folder $MONO_REGISTRY_PATH) from this machine's OS facts, for frm_Z9_Version.
set -e
: "${MONO_REGISTRY_PATH:?MONO_REGISTRY_PATH must name the registry folder}"
. /etc/os-release
key="$MONO_REGISTRY_PATH/LocalMachine/software/microsoft/windows nt/currentversion"
mkdir -p "$key"
build="$(uname -r)"
cat > "$key/values.xml" <<XML
<values>
<value name="OsBuildNumber" type="string">${build}</value>
<value name="WindowsProductName" type="string">${PRETTY_NAME}</value>
<value name="WindowsVersion" type="string">${VERSION_ID}</value>
<value name="OsName" type="string">${PRETTY_NAME}</value>
<value name="OsDisplayVersion" type="string">${VERSION_ID}</value>
</values>
XML
