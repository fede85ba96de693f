using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;
using System.ComponentModel.Design;
using System.Diagnostics;

namespace TelnoMex.My;
[global::Microsoft.VisualBasic.HideModuleName, StandardModule, DebuggerNonUserCode]
internal sealed class MySettingsProperty
{
    [global::System.ComponentModel.Design.HelpKeyword("My.Settings")]
    internal static MySettings Settings => MySettings.Default;
}
