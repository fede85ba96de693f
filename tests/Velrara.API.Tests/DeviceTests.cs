using System;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Velrara.API;
using Xunit;

namespace Velrara.API.Tests
{
    /// <summary>Velrara.API.Device against the device stand-in (stubs/coredll).</summary>
    public class DeviceTests
    {
        private static readonly string Temp = Path.GetTempPath();

        [Fact]
        public void Keyboard_SettingsRoundTripAndKeymapLoads()
        {
            Assert.Equal(Device.KbdType.KeyAlphaNumeric, Device.KeybdGetType());
            Assert.True(Device.KeybdSetMultitapDelay(Device.KbdMultitapDelay.Delay275));
            Assert.Equal(Device.KbdMultitapDelay.Delay275, Device.KeybdGetMultitapDelay());
            Assert.True(Device.KeybdSetKeyInputState(0x3));
            Assert.Equal(0x3u, Device.KeybdGetKeyInputState());

            string keymap = Path.Combine(Temp, "ALRIVAN.kmp");
            File.WriteAllText(keymap, "map");
            Assert.Equal(Device.KbdRemapError.RemapSuccess, Device.KeybdLoadKeymap(keymap));
            Assert.Equal("ALRIVAN.kmp", Device.KeybdGetKeymapID());
            Assert.Equal(Device.KbdRemapError.FileOpenError, Device.KeybdLoadKeymap(Path.Combine(Temp, "none.kmp")));
        }

        [Fact]
        public void CustomKeys_ListAndEntriesRoundTrip_AndAnEmptyListClearsTheTable()
        {
            var shiftA = (Device.DLKeys)Keys.A | Device.DLKeys.ShiftMod;
            var list = new[]
            {
                new Device.DLCustomKey { Key = (Device.DLKeys)Keys.F1, Output = shiftA },
                new Device.DLCustomKey { Key = (Device.DLKeys)Keys.F2, Output = (Device.DLKeys)Keys.B | Device.DLKeys.ControlMod | Device.DLKeys.AltMod },
            };
            Assert.True(Device.KeybdCustomSetList(list));
            Assert.True(Device.KeybdCustomGetList(out Device.DLCustomKey[] read));
            Assert.Equal(list, read);

            Assert.True(Device.KeybdCustomSetEntry(new Device.DLCustomKey { Key = (Device.DLKeys)Keys.F3, Output = (Device.DLKeys)Keys.C }));
            Device.DLKeys output = Device.DLKeys.None;
            Assert.True(Device.KeybdCustomGetEntry((Device.DLKeys)Keys.F1, ref output));
            Assert.Equal(shiftA, output);

            Assert.True(Device.KeybdCustomSetList(new Device.DLCustomKey[0]));
            Assert.True(Device.KeybdCustomGetList(out read));
            Assert.Empty(read);
            Assert.False(Device.KeybdCustomGetEntry((Device.DLKeys)Keys.F1, ref output));

            Assert.True(Device.KeybdCustomSetEnableState(true));
            Assert.True(Device.KeybdCustomGetEnableState());
        }

        [Fact]
        public void DeviceInfo_ComesFromTheDevice_AndAFailedReadGivesAnEmptyString()
        {
            Environment.SetEnvironmentVariable("VELRARA_SERIAL", "SN-4711");
            Assert.Equal("SN-4711", Device.GetSerialNumber());
            Assert.Equal(Device.DeviceModel.Falcon_X3, Device.GetModel());
            Assert.Equal("Falcon X3", Device.GetModelName());
            Assert.Equal("1.00", Device.GetFirmwareVersion());
            Device.DLVersionInfo[] versions = Device.GetReportedVersionsInfo();
            Assert.Equal(new[] { "Firmware", "Device API" }, Array.ConvertAll(versions, v => v.Label));
            Assert.Equal("\\Flash Disk", Device.GetFlashFileRoot());
            Assert.Equal(Device.OSType.WinCE, Device.GetOSType2());

            Environment.SetEnvironmentVariable("VELRARA_SERIAL", "-");
            Assert.Equal(string.Empty, Device.GetSerialNumber());
            Environment.SetEnvironmentVariable("VELRARA_SERIAL", null);
        }

        [Fact]
        public void Battery_InfoLevelPowerAndThresholds()
        {
            Environment.SetEnvironmentVariable("VELRARA_BATTERY", "35");
            Environment.SetEnvironmentVariable("VELRARA_EXTPOWER", "0");
            Assert.Equal(35, Device.GetBatteryLevel());
            Assert.False(Device.GetExtPowerStatus());
            Environment.SetEnvironmentVariable("VELRARA_BATTERY", null);
            Environment.SetEnvironmentVariable("VELRARA_EXTPOWER", null);

            Assert.True(Device.GetBatteryInfo(out Device.BatteryInfo info));
            Assert.Equal(2200u, info.Capacity);
            Assert.Equal(2024, info.Year);
            Assert.StartsWith("BAT-STANDIN", info.SerialNumber);
            Assert.Equal(32, info.SerialNumber.Length);

            Assert.True(Device.SetBatteryThreshold(new Device.BatteryThreshold { Low = 30, Critical = 10 }));
            Assert.True(Device.GetBatteryThreshold(out Device.BatteryThreshold threshold));
            Assert.Equal(30, threshold.Low);
            Assert.Equal(10, threshold.Critical);
        }

        [Fact]
        public void PowerDisplayAndTouchScreen_SettingsRoundTrip()
        {
            Assert.True(Device.SetBatterySuspendTimeout(120000));
            Assert.Equal(120000, Device.GetBatterySuspendTimeout());
            Assert.True(Device.SetACSuspendTimeout(0));
            Assert.Equal(0, Device.GetACSuspendTimeout());

            Assert.Equal(Device.DisplayBrightness.Low, Device.DisplaySetBkltBrightness(Device.DisplayBrightness.Low));
            Assert.Equal(Device.DisplayBrightness.Low, Device.DisplayGetBkltBrightness());
            Device.DisplayBkltEnable(Device.DisplayBacklight.Disable);
            Assert.Equal(Device.DisplayBacklight.Disable, Device.DisplayGetBkltState());

            Assert.True(Device.SetTouchScreenEnable(false));
            Assert.True(Device.GetTouchScreenEnable(out bool enabled));
            Assert.False(enabled);
            Assert.True(Device.SetTouchScreenEnable(true));
        }

        [Fact]
        public void Radios_PowerStatesAndWiFiReadings()
        {
            Assert.True(Device.SetWiFiPowerState(true));
            Assert.True(Device.GetWiFiPowerStatus());
            Assert.True(Device.WiFiGetMacAddress(out byte[] mac));
            Assert.Equal(6, mac.Length);
            Assert.True(Device.WiFiGetRssi(out int rssi));
            Assert.True(rssi < 0);
            Assert.True(Device.SetGPSPowerState(true));
            Assert.True(Device.GetGPSPowerStatus());
            Assert.True(Device.SetWiFiPowerState(false));
            Assert.False(Device.WiFiGetRssi(out rssi));
        }

        [Fact]
        public void Bluetooth_DiscoversPairsAndClearsSerialDevices()
        {
            Environment.SetEnvironmentVariable("VELRARA_BT_DEVICES", "Zebra RW420@00A0960E1F2A;Scanner@001122334455");
            Assert.True(Device.BtInitialize());
            Assert.True(Device.BtEnable(true));
            Assert.True(Device.BtStatus(out bool status) && status);
            Assert.True(Device.BtClearAllPairings());

            Device.BTDevice[] found = Device.BtDiscoverSerialDevices();
            Assert.Equal(2, found.Length);
            Assert.StartsWith("Zebra RW420", found[0].Name);
            Assert.Equal(0x00A0960E1F2Aul, found[0].Addr);

            Assert.True(Device.BtCreateSerialPairing("00A0960E1F2A".ToCharArray(), 8));
            Assert.False(Device.BtCreateSerialPairing("FFFFFFFFFFFF".ToCharArray(), 9));
            Assert.Equal(1, Device.BtGetPairingCount());
            Device.BTPair pairs = Device.BtGetPairingInfo(Device.BtGetPairingCount());
            Assert.Equal("Zebra RW420", pairs.Name[0]);
            Assert.Equal("00A0960E1F2A", pairs.AddrStr[0]);
            Assert.Equal("COM8:", pairs.Port[0]);

            Assert.True(Device.BtClearSerialPairing("00A0960E1F2A".ToCharArray()));
            Assert.Equal(0, Device.BtGetPairingCount());
            Assert.True(Device.BtTerminate());
            Environment.SetEnvironmentVariable("VELRARA_BT_DEVICES", null);
        }

        [Fact]
        public void AccelerometerStream_RaisesDataReadyWhileEnabled()
        {
            int samples = 0;
            var received = new ManualResetEvent(false);
            using (var stream = new Device.AccStream(20))
            {
                stream.DataReady += (sender, e) => { if (Interlocked.Increment(ref samples) == 3) received.Set(); };
                Assert.Equal(0, samples);
                stream.Enable = true;
                Assert.True(received.WaitOne(5000));
                stream.Enable = false;
            }
        }

        [Fact]
        public void ResetAndBeep_ReachTheDevice()
        {
            string log = Path.Combine(Temp, "velrara" + Guid.NewGuid().ToString("N") + ".log");
            Environment.SetEnvironmentVariable("VELRARA_LOG", log);
            Assert.True(Device.PlayBeep(Device.BeepTone.F3000Hz, Device.BeepTime.T130ms, false));
            Assert.True(Device.Reset(Device.BootType.Warm));
            Assert.Equal(Device.BootType.Warm, Device.GetBootType());
            Environment.SetEnvironmentVariable("VELRARA_LOG", null);
            Assert.Equal(new[] { "beep " + (int)Device.BeepTone.F3000Hz + " " + (int)Device.BeepTime.T130ms, "reset 1 0" }, File.ReadAllLines(log));
        }

        [Fact]
        public void MissingLibrary_GivesTheDocumentedErrorValues()
        {
            // A copy of the assembly without its dllmap and native library, in a domain of its own.
            string dir = Path.Combine(Temp, "nolib" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            File.Copy(typeof(Device).Assembly.Location, Path.Combine(dir, "Velrara.API.dll"));
            File.Copy(typeof(DeviceTests).Assembly.Location, Path.Combine(dir, "Velrara.API.Tests.dll"));
            AppDomain domain = AppDomain.CreateDomain("nolib", null, new AppDomainSetup { ApplicationBase = dir + "/" });
            domain.DoCallBack(() =>
            {
                Type device = System.Reflection.Assembly.Load("Velrara.API").GetType("Velrara.API.Device");
                AppDomain.CurrentDomain.SetData("level", device.GetMethod("GetBatteryLevel").Invoke(null, null));
                AppDomain.CurrentDomain.SetData("model", device.GetMethod("GetModel").Invoke(null, null).ToString());
                AppDomain.CurrentDomain.SetData("serial", device.GetMethod("GetSerialNumber").Invoke(null, null));
            });
            Assert.Equal(Device.DLError, domain.GetData("level"));
            Assert.Equal("Error", domain.GetData("model"));
            Assert.Equal(string.Empty, domain.GetData("serial"));
            AppDomain.Unload(domain);
        }

        [Fact]
        public void HandheldDeviceClass_GivesTheModelAndSerialOfTheDevice()
        {
            Environment.SetEnvironmentVariable("VELRARA_SERIAL", "SN-0815");
            var pda = new Velrara.Device.Device();
            string model = string.Empty, serial = null;
            pda.GetName(ref model);
            Assert.Equal("Falcon X3", model);
            Assert.True(pda.GetSerialNumber(ref serial));
            Assert.Equal("SN-0815", serial);
            Assert.True(pda.ResetTerm(true));
            Assert.Equal(Device.BootType.Cold, Device.GetBootType());
            Environment.SetEnvironmentVariable("VELRARA_SERIAL", null);
        }
    }
}
