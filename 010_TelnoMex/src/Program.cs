namespace TelnoMex
{
	/// <summary>The nightly backup job: one run of Main.Run.</summary>
	internal static class Program
	{
		private static void Main()
		{
			TelnoMex.Main.Run();
		}
	}
}
