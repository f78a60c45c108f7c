#!/bin/sh
# Stand-in for the installers of IronCAD and of the suite: writes the registry values they would
# write (Mono keeps the registry in files under ~/.mono/registry), pointing the suite's folders at
# this repository so that its shipped data is found.
ROOT=$(cd "$(dirname "$0")/.." && pwd)
csharp -e "
var suite = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@\"Software\\Prirevo\\IronPROXT\");
// ApplDir ends with a backslash, as the installer writes it (see its machine-wide values below).
suite.SetValue(\"ApplDir\", @\"$ROOT\\\");
suite.SetValue(\"PrefsDir\", @\"$ROOT/Prefs\");
suite.SetValue(\"TemplateDir\", @\"$ROOT/Templates\");
suite.SetValue(\"NumberingDir\", @\"$ROOT/Prefs/Numbering\");
// IronCAD's installer: the version the suite looks for, and its install folder (stubs/IronCAD,
// whose Bin is the suite's bin/ with IronCAD.exe).
Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@\"Software\\IronCAD\\New User Settings\\IRONCAD 19.0\").Close();
var ic = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@\"Software\\IronCAD\\IRONCAD 19.0\\Directories\");
ic.SetValue(\"Install\", @\"$ROOT/stubs/IronCAD/\");
ic.SetValue(\"Working\", @\"$ROOT/\");
Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@\"Software\\IronCAD\\IRONCAD 19.0\\Applications\").Close();
// The suite's installer: the batch add-in server (013), loaded only while 001 or 020 enable it.
var bam = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@\"Software\\IronCAD\\IRONCAD 19.0\\Applications\\IronPROXT_BAM\");
bam.SetValue(\"ProgID\", \"IPROBatchAddIn.IPROBatchMgr\");
if (bam.GetValue(\"LoadOnStartup\") == null) bam.SetValue(\"LoadOnStartup\", 0);
// The suite's installer: its machine-wide values, which 012 copies to the user's key at IronCAD's
// start, with the data folders in this repository (ApplDir ends with a backslash, as on Windows:
// 012 cuts the shipped files' paths after it); and 012's add-in server, loaded by IronCAD.
var lm = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@\"Software\\Prirevo\\IronPROXT\");
lm.SetValue(\"ApplDir\", @\"$ROOT\\\");
lm.SetValue(\"NameVersion\", \"XT\");
lm.SetValue(\"ProductVersion\", \"18.06.00\");
lm.SetValue(\"PrefsDir\", @\"$ROOT/Prefs\");
lm.SetValue(\"MaterialDir\", @\"$ROOT/DataFiles/Materials/\");
lm.SetValue(\"NormeDir\", @\"$ROOT/DataFiles/\");
lm.SetValue(\"MelneToDir\", @\"$ROOT/DataFiles/Library/\");
lm.SetValue(\"ArchDir\", @\"$ROOT/DataFiles/Arch/\");
// The same data folders in the user's key, as 012's first start copies them: 012 then finds the
// shipped files already in place instead of copying another checkout's over them.
foreach (var name in new[] { \"MaterialDir\", \"NormeDir\", \"MelneToDir\", \"ArchDir\" }) suite.SetValue(name, lm.GetValue(name));
// 017 bearings: the norm list, its folder under NormeDir, the tables' folder and the normatives INI
// (the key as the part's code spells it, with doubled backslashes).
var brg = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@\"Software\\\\Prirevo\\\\IronPROXT\\\\Bearings\\\\\");
brg.SetValue(\"Norme#0\", \"UNI\");
brg.SetValue(\"Norme Dir#0\", @\"Norme\\UNI\\\");
brg.SetValue(\"Data#0\", @\"Bearings\\\");
brg.SetValue(\"File INI#0\", \"Bearings.ini\");
// 021 fasteners: the norm list, its folder under NormeDir, and per family (0 bolts, 1 screws, 2
// headless screws, 3 washers, 4 nuts) the tables' folder and the normatives INI.
var fst = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@\"Software\\\\Prirevo\\\\IronPROXT\\\\Fasteners\\\\\");
fst.SetValue(\"Norme#0\", \"UNI\");
fst.SetValue(\"Norme Dir#0\", @\"Norme\\UNI\\\");
var fam = new[] { \"Bolts\", \"Screws\", \"ScrewsND\", \"Washers\", \"Nuts\" };
for (int f = 0; f < fam.Length; f++) { fst.SetValue(\"Data#\" + f, fam[f] + @\"\\\"); fst.SetValue(\"File INI#\" + f, fam[f] + \".ini\"); }
var addin = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@\"Software\\IronCAD\\IRONCAD 19.0\\Applications\\IronPROXT\");
addin.SetValue(\"ProgID\", \"IPROInit.IPROStartup\");
addin.SetValue(\"LoadOnStartup\", 1);
print(\"registry set for $ROOT\");
"
ln -sfn ../../bin "$ROOT/stubs/IronCAD/Bin"
# The suite's programs live in <application folder>\Bin (008 starts IPROExportExe.exe there).
ln -sfn bin "$ROOT/Bin"
# Windows Paint, which the image manager (007) starts: a stand-in that keeps the picture in ~/Paint.
ln -sfn "$ROOT/stubs/MSPaint" /usr/local/bin/MSPaint
# The desktop's opener, which opens 031's attachments: where the machine has none (Debian's
# xdg-utils), a stand-in that records the file in ~/Opened.log.
[ -x /usr/bin/xdg-open ] || ln -sfn "$ROOT/stubs/xdg-open" /usr/local/bin/xdg-open
