// Stand-in for the PSC terminal SDK's unit API: the serial number is the handheld's, from the
// setting VELRARA_SERIAL (environment); the backlight brightness (0-100) is kept while the program runs.
using System;

namespace Terminal.API
{
    public class UnitAPI
    {
        private static int brightness = 50;

        public static string UnitGetSerialNumber() => Environment.GetEnvironmentVariable("VELRARA_SERIAL") ?? "";

        public static int DispGetBkltBrightness() => brightness;

        public static void DispSetBkltBrightness(int level)
        {
            brightness = Math.Max(0, Math.Min(100, level));
        }
    }
}
