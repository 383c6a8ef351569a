#!/usr/bin/env bash
# Stand-in for the data server's installation: points parameters.xml of stubs/database at this
# checkout (absolute file:// urls) and sets the per-user DDT setting General\ServerName to it,
# in Mono's registry files (~/.mono/registry, HKCU, lower-case key folders).
set -euo pipefail
db="$(cd "$(dirname "$0")/database" && pwd)"
url="file://${db//&/&amp;}"
sed -i -E "s#>file://[^<]*/stubs/database#>${url//&/\\&}#g" "$db/parameters.xml"
key="$HOME/.mono/registry/CurrentUser/software/vb and vba program settings/ddt/general"
mkdir -p "$key"
[ -f "$key/values.xml" ] || printf '<values>\n</values>\n' > "$key/values.xml"
sed -z -i -E 's#<value name="ServerName"[^>]*>[^<]*</value>\n?##' "$key/values.xml"
sed -i "s#</values>#<value name=\"ServerName\" type=\"string\">${url//&/\\&}</value>\n</values>#" "$key/values.xml"
# The installation also creates the key Diag\Scan, which the database selector writes its project,
# custom folder and last zone to (it opens it for writing and does not create it); values kept.
scan="$HOME/.mono/registry/CurrentUser/software/vb and vba program settings/ddt/diag/scan"
mkdir -p "$scan"
[ -f "$scan/values.xml" ] || printf '<values>\n</values>\n' > "$scan/values.xml"
echo "ServerName = $url"
