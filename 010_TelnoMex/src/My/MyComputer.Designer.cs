using System.ComponentModel;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;
using System.Diagnostics;
using System.CodeDom.Compiler;

using Microsoft.VisualBasic.Devices;

namespace TelnoMex.My
{
	[GeneratedCode("MyTemplate", "11.0.0.0"), EditorBrowsable(EditorBrowsableState.Never)]
	internal class MyComputer : global::Microsoft.VisualBasic.Devices.Computer
	{

		[DebuggerHidden, EditorBrowsable(EditorBrowsableState.Never)]
		public MyComputer() : base()
		{
		}

	}
}
