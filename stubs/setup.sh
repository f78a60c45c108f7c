#!/bin/sh
# Stand-in for the installers of IronCAD and of the suite: writes the registry values they would
# write (Mono keeps the registry in files under ~/.mono/registry), pointing the suite's folders at
# this repository so that its shipped data is found.
ROOT=$(cd "$(dirname "$0")/.." && pwd)
csharp -e "
var suite = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@\"Software\\Prirevo\\IronPROXT\");
suite.SetValue(\"ApplDir\", @\"$ROOT/\");
suite.SetValue(\"PrefsDir\", @\"$ROOT/Prefs\");
print(\"registry set for $ROOT\");
"
