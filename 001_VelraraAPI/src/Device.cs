using System;
using System.Runtime.InteropServices;
using System.Text;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Win32;



namespace Velrara.API
{
	#region Device class
	/// <summary>
	/// Provides the set of functions for low level operations.
	/// </summary>
	public sealed class Device
	{
		private const int size_Name = 512;
		private const int size_AddrStr = 28;
		private const int size_BT_DEVICE = 552;
		
        /// <summary>
        /// Constant for Velrara library missing
        /// </summary>
        public const int DLError = -1;
		/// <summary>
		///  Retrives the type of keyboard installed
		/// </summary>
		/// <returns>Device.KbdType</returns>
        public static Device.KbdType KeybdGetType()
        {
			// An error from the native layer comes back as KbdType.KeyError (-1).
			return (Device.KbdType)DeviceWrapApi.Unmanaged_KeybdGetType();
        }
		/// <summary>
		///  Red the current setting for the multiple letter tap delay.
		/// </summary>
		/// <returns></returns>
        public static Device.KbdMultitapDelay KeybdGetMultitapDelay()
        {
			return (Device.KbdMultitapDelay)DeviceWrapApi.Unmanaged_KeybdGetMultitapDelay();
        }
		/// <summary>
		///  Set the delay for multi letter access to an alpha numeric device
		/// </summary>
		/// <param name="DelaySetting"></param>
		/// <returns></returns>
        public static bool KeybdSetMultitapDelay(Device.KbdMultitapDelay DelaySetting)
        {
			return DeviceWrapApi.Unmanaged_KeybdSetMultitapDelay((int)DelaySetting);
        }
		/// <summary>
		/// Load the remap keyboard table.
		/// </summary>
		/// <param name="keyMapPath">The path and name of the map file</param>
		/// <returns></returns>
        public static Device.KbdRemapError KeybdLoadKeymap(string keyMapPath)
        {
			StringBuilder sbkeyMapPath = new StringBuilder(keyMapPath);
			int i = DeviceWrapApi.Unmanaged_KeybdLoadKeymap(sbkeyMapPath);
			return (KbdRemapError)i;
        }
		/// <summary>
		///  Retrieve the ID of the currently loaded keyboard map.
		/// </summary>
		/// <returns></returns>
        public static string KeybdGetKeymapID()
        {
			// The ID buffer holds 17 chars. On failure, an empty string is returned.
			StringBuilder sbKeymapID = new StringBuilder(17);
			bool bRetVal;
			bRetVal = DeviceWrapApi.Unmanaged_KeybdGetKeymapID(sbKeymapID, 17);
            if (!bRetVal)
            {
                return string.Empty;
            }
			return sbKeymapID.ToString();
        }
		/// <summary>
		/// Retrieve the current status of any of the modifiers on the keyboard.
		/// </summary>
		/// <returns></returns>
        public static uint KeybdGetKeyInputState()
        {
			return DeviceWrapApi.Unmanaged_KeybdGetKeyInputState();
        }
		/// <summary>
		/// Sets the status of any of the modifiers on the keyboard.
		/// </summary>
		/// <param name="State"></param>
		/// <returns></returns>
        public static bool KeybdSetKeyInputState(uint State)
        {
			return DeviceWrapApi.Unmanaged_KeybdSetKeyInputState(State);
        }
		/// <summary>
		/// Program the Custom key table
		/// </summary>
		/// <param name="List">An array of DLCustomKeys to program into the custom key table</param>
		/// <returns></returns>
		public static bool KeybdCustomSetList(Device.DLCustomKey[] List)
		{
			bool bRetVal = false;
            // An empty list clears the table instead of programming zero entries. A null list
            // throws NullReferenceException here.
            if (List.Length == 0)
            {
                bRetVal = DeviceWrapApi.Unmanaged_KeybdCustomClearList();
            }
            else if (List.Length > 0)
            {
				// Each entry is two packed 16-bit keys, so the native buffer takes 4 bytes per
				// entry.
				int iSize = List.Length * 4;
				short[] KeyList = new short[2 * List.Length];
                for (int i = 0; i < List.Length; i++)
                {
					// Entries are interleaved in the buffer as key, output, key, output, and so
					// on. KeybdCustomGetList unpacks them in the same order.
					KeyList[(2 * i)] = (short)Device.PackDLKey(List[i].Key);
					KeyList[((2 * i) + 1)] = (short)Device.PackDLKey(List[i].Output);
                }
				IntPtr lpTemp = WinCEApi.AllocHLocal(iSize);
				if (lpTemp != IntPtr.Zero)
				{
					GCHandle tmpPtr = GCHandle.Alloc(lpTemp, GCHandleType.Pinned);
					if (tmpPtr.IsAllocated)
					{
						System.Runtime.InteropServices.Marshal.Copy(KeyList, 0, lpTemp, (2 * List.Length));
	                    bRetVal = DeviceWrapApi.Unmanaged_KeybdCustomSetList(lpTemp, (uint)List.Length);
	                }
					tmpPtr.Free();
	            }
	            // This runs even when allocation returned zero, so FreeHLocal also receives
	            // IntPtr.Zero on that path.
	            WinCEApi.FreeHLocal(lpTemp);
			}
			return bRetVal;
		}
		/// <summary>
		/// Reads the Custom keyboard table.
		/// </summary>
		/// <param name="List">An array of DLCustomKeys read from the custom key table</param>
		/// <returns></returns>
		public static bool KeybdCustomGetList(out DLCustomKey[] List)
		{
            bool bRetVal = false;
			int iRetListLen = 0;
            List = new Device.DLCustomKey[0];
			// A negative length means failure, and List stays an empty array. With a length of
			// zero the call still goes through and returns true with an empty array.
			iRetListLen = DeviceWrapApi.Unmanaged_KeybdCustomGetListLength();
            if (iRetListLen >= 0)
            {
				IntPtr lpTemp = WinCEApi.AllocHLocal((iRetListLen * 4));
				short[] KeyList = new short[(iRetListLen * 2)];
                if (lpTemp != IntPtr.Zero)
                {
					GCHandle tmpPtr = GCHandle.Alloc(lpTemp, GCHandleType.Pinned);
                    if (tmpPtr.IsAllocated)
                    {
                        // Success from the native call is any non-negative result. Only then is
                        // the buffer copied and decoded.
                        if (DeviceWrapApi.Unmanaged_KeybdCustomGetList(lpTemp, (uint)iRetListLen) >= 0)
                        {
							System.Runtime.InteropServices.Marshal.Copy(lpTemp, KeyList, 0, (iRetListLen * 2));
                            List = new Device.DLCustomKey[iRetListLen];
                            for (int i = 0; i < iRetListLen; i++)
                            {
								List[i].Key = Device.UnpackDLKey((ushort)KeyList[(2 * i)]);
								List[i].Output = Device.UnpackDLKey((ushort)KeyList[((2 * i) + 1)]);
                            }
				            bRetVal = true;
                        }
                    }
                    tmpPtr.Free();
                }
                WinCEApi.FreeHLocal(lpTemp);
            }
			return bRetVal;
		}
		/// <summary>
		/// Clears all custom key entries in the table.
		/// </summary>
		/// <returns></returns>
        public static bool KeybdCustomClearList()
        {
            return DeviceWrapApi.Unmanaged_KeybdCustomClearList();
        }
		/// <summary>
		/// Adds a single entry to the custom key table.
		/// </summary>
		/// <param name="CustomKey"></param>
		/// <returns></returns>
		public static bool KeybdCustomSetEntry(Device.DLCustomKey CustomKey)
		{
			return DeviceWrapApi.Unmanaged_KeybdCustomSetEntry(Device.PackDLKey(CustomKey.Key), Device.PackDLKey(CustomKey.Output));
		}
		/// <summary>
		/// Retrievesa a single entry from the custom key table.
		/// </summary>
		/// <param name="Key"></param>
		/// <param name="Output"></param>
		/// <returns></returns>
		public static bool KeybdCustomGetEntry(Device.DLKeys Key, ref Device.DLKeys Output)
		{
			bool bRetVal = false;
			ushort outVal = 0;
			if (DeviceWrapApi.Unmanaged_KeybdCustomGetEntry(Device.PackDLKey(Key), ref outVal))
			{
				bRetVal = true;
				Output = Device.UnpackDLKey(outVal);
			}
			return bRetVal;
		}
		/// <summary>
		/// Enables system level custom key remapping.
		/// </summary>
		/// <param name="Enable"></param>
		/// <returns></returns>
		public static bool KeybdCustomSetEnableState(bool Enable)
		{
			return DeviceWrapApi.Unmanaged_KeybdCustomSetEnableState(Enable);
		}
		/// <summary>
		/// Checks to see if system level custom key remapping is enabled.
		/// </summary>
		/// <returns></returns>
        public static bool KeybdCustomGetEnableState()
        {
			return DeviceWrapApi.Unmanaged_KeybdCustomGetEnableState();
        }
		/// <summary>
		/// Gets the device's boot type.
		/// </summary>
		/// <returns></returns>
        public static Device.BootType GetBootType()
        {
			return (Device.BootType)DeviceWrapApi.Unmanaged_DeviceGetBootType();
		}
		/// <summary>
		/// Gets the device's firmware version.
		/// </summary>
		/// <returns></returns>
        public static string GetFirmwareVersion()
        {
			StringBuilder sbFirmwareVer = new StringBuilder(20);
			StringBuilder sbFullFirmwareVer = new StringBuilder(24);
			int i1 = DeviceWrapApi.Unmanaged_DeviceGetVersionCount();
	        // Version slot 0 holds the firmware entry (see VersionIndex.Firmware). Labels are
	        // limited to 24 chars and versions to 20 chars.
	        if (i1 > 0 && DeviceWrapApi.Unmanaged_DeviceGetVersionInfo(0, sbFullFirmwareVer, 24, sbFirmwareVer, 20))
	        {
		        return sbFirmwareVer.ToString();
	        }
	        return string.Empty;
		}
        public static DLVersionInfo[] GetReportedVersionsInfo() 
        {
            StringBuilder sbVersion = new StringBuilder(20);
			StringBuilder sbLabel = new StringBuilder(24);
            int iVersionsCount = DeviceWrapApi.Unmanaged_DeviceGetVersionCount();
            // If any slot fails to read, the whole result becomes null rather than a partial
            // array. A count of zero gives an empty array, and a negative count throws.
            Device.DLVersionInfo[] retValue = new Device.DLVersionInfo[iVersionsCount];
            for (int i = 0; i < iVersionsCount; i++)
            {
                // The two builders are reused for every slot. ToString copies their contents each
                // time, so each entry keeps its own text.
                if (!DeviceWrapApi.Unmanaged_DeviceGetVersionInfo((uint)i, sbLabel, 24, sbVersion, 20))
                {
                    retValue = null;
                    break;
                }
				retValue[i] = new Device.DLVersionInfo(sbLabel.ToString(), sbVersion.ToString());
            }
	        return retValue;
		}
        /// <summary>
        /// Read the current root folder path for the flash storage.
        /// </summary>
        /// <returns></returns>
        public static string GetFlashFileRoot()
		{
			// The return value of the native call is ignored, so on failure the result is whatever
			// the builder holds, normally empty.
			StringBuilder sbFileRoot = new StringBuilder(17);
			DeviceWrapApi.Unmanaged_DeviceGetFlashFileRoot(sbFileRoot, 17);
			return sbFileRoot.ToString();
        }
		/// <summary>
		/// Sets the touch screen ACTIVE or INACTIVE. The default is touch screen is active.
		/// </summary>
		/// <param name="bEnable"></param>
		/// <returns></returns>
        public static bool SetTouchScreenEnable(bool bEnable)
        {
			return DeviceWrapApi.Unmanaged_DeviceSetTouchScreenEnable(bEnable);
        }
		/// <summary>
		/// Reads the database setting for the touch screen.
		/// </summary>
		/// <param name="enabled"></param>
		/// <returns></returns>
		public static bool GetTouchScreenEnable(out bool enabled)
		{
            enabled = false;

            IntPtr lpEnabled = WinCEApi.AllocHLocal(4);
            if (lpEnabled == IntPtr.Zero)
            {
                return false;
            }

            GCHandle hEnabled = GCHandle.Alloc(lpEnabled, GCHandleType.Pinned);
            bool bRes = DeviceWrapApi.Unmanaged_DeviceGetTouchScreenEnable(lpEnabled);
            if (bRes)
            {
                // The native side writes a 32-bit flag, and any nonzero value means enabled.
                enabled = 0 != Marshal.ReadInt32(lpEnabled);
            }

            hEnabled.Free();

            WinCEApi.FreeHLocal(lpEnabled);

            return bRes;
		}
		/// <summary>
		/// Gets the model
		/// </summary>
		/// <returns></returns>
		public static Device.DeviceModel GetModel()
		{
			return (Device.DeviceModel)DeviceWrapApi.Unmanaged_DeviceGetModel();
		}
		/// <summary>
		/// Gets the model name. This is typically the string printed on the device.
		/// </summary>
		/// <returns></returns>
        public static string GetModelName()
        {
			StringBuilder sbModelName = new StringBuilder(255);
			// A negative result means failure, and an empty string is returned.
			int i = DeviceWrapApi.Unmanaged_DeviceGetModelName(sbModelName, 255);
            if (i >= 0)
            {
                return sbModelName.ToString();
            }
            return string.Empty;
        }
        /// <summary>
        /// Gets the device's serial number string.
        /// </summary>
        /// <returns></returns>
        public static string GetSerialNumber()
        {
            StringBuilder sbSerNum = new StringBuilder(17);
            bool bRetVal = DeviceWrapApi.Unmanaged_DeviceGetSerialNumber(sbSerNum, 17);
            if (!bRetVal)
            {
                return string.Empty;
            }
            return sbSerNum.ToString();
        }
        public static bool GetBatteryInfo(out BatteryInfo info)
        {
            info = new BatteryInfo();
            info.Capacity = 0;
            info.Year = 0;
            info.Week = 0;
            info.SerialNumber = string.Empty;
            info.Manufacturer = string.Empty;

            bool bRetVal = true;

            char[] SNorMFR_C = new char[32];
            // Native battery record layout: 4-byte capacity, 2-byte year, 2-byte week, a 16-char
            // UTF-16 serial number at offset 8 and a 16-char UTF-16 manufacturer at offset 40.
            // That gives 8 + 32 + 32 = 72 bytes.
            const int iBufSize = 72;
            IntPtr lpInfo = WinCEApi.AllocHLocal(iBufSize);

            if (lpInfo == IntPtr.Zero)
            {
                return false;
            }

            GCHandle hInfo = GCHandle.Alloc(lpInfo, GCHandleType.Pinned);

            try
            {
                if (!DeviceWrapApi.Unmanaged_DeviceGetBatteryInfo(lpInfo))
                {
                    // Any failure is routed through the catch block. The method then returns
                    // false, and info keeps its zeroed defaults or any fields already filled.
                    throw new Exception();
                }

                byte[] tmp = new byte[iBufSize];
                Marshal.Copy(lpInfo, tmp, 0, iBufSize);

                if (tmp != null && tmp.Length == iBufSize)
                {
                    info.Capacity = BitConverter.ToUInt32(tmp, 0);
                    info.Year = BitConverter.ToUInt16(tmp, 4);
                    info.Week = BitConverter.ToUInt16(tmp, 6);

                    Array.Clear(SNorMFR_C, 0, SNorMFR_C.Length);
                    for (int i = 0; i < 16; i++)
                    {
                        SNorMFR_C[i] = BitConverter.ToChar(tmp, 8 + i * 2);
                    }
                    // The char buffer is 32 long but only 16 chars are filled, so the string
                    // always has 32 chars, with NUL padding included.
                    info.SerialNumber = new string(SNorMFR_C);

                    Array.Clear(SNorMFR_C, 0, SNorMFR_C.Length);
                    for (int i = 0; i < 16; i++)
                    {
                        SNorMFR_C[i] = BitConverter.ToChar(tmp, 40 + i * 2);
                    }
                    info.Manufacturer = new string(SNorMFR_C);
                }
                else
                {
                    throw new Exception();
                }
            }
            catch (Exception)
            {
                bRetVal = false;
            }
            finally
            {
                // This runs on every path, so the pinned handle and the local allocation are
                // released even when a read fails.
                hInfo.Free();
                WinCEApi.FreeHLocal(lpInfo);
            }

            return bRetVal;
        }
        /// <summary>
		/// Gets the level of the battery measured in per cent from 0 to 100.
		/// </summary>
		/// <returns></returns>
        public static int GetBatteryLevel()
        {
			return DeviceWrapApi.Unmanaged_DeviceGetBatteryLevel();
        }
		/// <summary>
		/// Checks to see if the device is plugged into the cradle or a power adapter.
		/// </summary>
		/// <returns></returns>
        public static bool GetExtPowerStatus()
        {
			return DeviceWrapApi.Unmanaged_DeviceGetExtPowerStatus();
        }
		/// <summary>
		/// Gets the current auto-suspend timout value for a device running on batteries in ms.
		/// </summary>
		/// <returns></returns>
        public static int GetBatterySuspendTimeout()
        {
			return DeviceWrapApi.Unmanaged_DeviceGetBatterySuspendTimeout();
        }
		/// <summary>
		/// Sets the current auto-suspend timout value for a device running on batteries in ms.
		/// </summary>
		/// <param name="Timeout"></param>
		/// <returns></returns>
		public static bool SetBatterySuspendTimeout(uint Timeout)
		{
			return DeviceWrapApi.Unmanaged_DeviceSetBatterySuspendTimeout(Timeout);
		}
		/// <summary>
		/// Gets the current auto-suspend timout value for a device running on external power in ms.
		/// </summary>
		/// <returns></returns>
		public static int GetACSuspendTimeout()
		{
			return DeviceWrapApi.Unmanaged_DeviceGetACSuspendTimeout();
		}
		/// <summary>
		/// Sets the current auto-suspend timout value for a device running on external power in ms.
		/// </summary>
		/// <param name="Timeout"></param>
		/// <returns></returns>
        public static bool SetACSuspendTimeout(uint Timeout)
        {
			return DeviceWrapApi.Unmanaged_DeviceSetACSuspendTimeout(Timeout);
        }
        /// <summary>
        /// Enables\disables the GSM modem (Elf only) to save power when the modem is not needed.
        /// </summary>
        /// <param name="Enable"></param>
        /// <returns></returns>
        public static bool EnableModem(bool Enable)
        {
            return DeviceWrapApi.Unmanaged_DeviceEnableModem(Enable);
        }
		/// <summary>
		/// Generates a tone of the specified duration.
		/// </summary>
		/// <param name="Tone"></param>
		/// <param name="Duration"></param>
		/// <param name="Asynchronous"></param>
		/// <returns></returns>
        public static bool PlayBeep(Device.BeepTone Tone, Device.BeepTime Duration, bool Asynchronous)
        {
			return DeviceWrapApi.Unmanaged_DevicePlayBeep(Tone, Duration, Asynchronous);
        }
		/// <summary>
		/// Enables or disables one of the on the hand terminal LEDs.
		/// </summary>
		/// <param name="LED"></param>
		/// <param name="Enable"></param>
		/// <returns></returns>
        public static bool EnableLED(Device.LEDs LED, bool Enable)
        {
			return DeviceWrapApi.Unmanaged_DeviceEnableLED(LED, Enable);
        }
		/// <summary>
		/// Causes an on the hand terminal LED to blink.
		/// </summary>
		/// <param name="LED"></param>
		/// <param name="Count"></param>
		/// <param name="OnTime"></param>
		/// <param name="OffTime"></param>
		/// <returns></returns>
        public static bool BlinkLED(Device.LEDs LED, int Count, uint OnTime, uint OffTime)
        {
			return DeviceWrapApi.Unmanaged_DeviceBlinkLED(LED, Count, OnTime, OffTime);
        }
		public static bool SetBatteryThreshold(BatteryThreshold batThreshold)
		{
			IntPtr lpThreshold = WinCEApi.AllocHLocal(4);
			if (lpThreshold == IntPtr.Zero)
			{
				return false;
			}
			GCHandle hThreshold = GCHandle.Alloc(lpThreshold, GCHandleType.Pinned);
			// The native side expects two consecutive 16-bit values, Low then Critical, which is
			// why the buffer is 4 bytes.
			short[] threshold = new short[] { (short)batThreshold.Low, (short)batThreshold.Critical };
			System.Runtime.InteropServices.Marshal.Copy(threshold, 0, lpThreshold, threshold.Length);
			bool bRetVal = DeviceWrapApi.Unmanaged_DeviceSetBatteryThreshold(lpThreshold);
			// Here the memory is freed before its pin is released, which is the reverse of the
			// order used in the other methods.
			WinCEApi.FreeHLocal(lpThreshold);
			hThreshold.Free();
			return bRetVal;
		}
		public static bool GetBatteryThreshold(out BatteryThreshold batThreshold)
		{
            batThreshold = new BatteryThreshold();
            IntPtr lpThreshold = WinCEApi.AllocHLocal(4);
            if (lpThreshold == IntPtr.Zero)
            {
                return false;
            }
            GCHandle hThreshold = GCHandle.Alloc(lpThreshold, GCHandleType.Pinned);
            bool bRetVal = DeviceWrapApi.Unmanaged_DeviceGetBatteryThreshold(lpThreshold);
            if (bRetVal)
            {
				short[] threshold = new short[2];
                System.Runtime.InteropServices.Marshal.Copy(lpThreshold, threshold, 0, threshold.Length);
				// The signed shorts are reinterpreted as unsigned, so raw values above 32767 come
				// through intact.
				batThreshold.Low = (ushort)threshold[0];
				batThreshold.Critical = (ushort)threshold[1];
            }
            hThreshold.Free();
            WinCEApi.FreeHLocal(lpThreshold);
            return bRetVal;
		}
		/// <summary>
		/// Gets a bit mask indicating which hardwaree components are available on the device.
		/// </summary>
		/// <param name="hardware"></param>
		/// <returns></returns>
        public static bool GetHardwareInfo(out int hardware)
        {
			hardware = 0;
			IntPtr lpHardware = WinCEApi.AllocHLocal(4);
			if (lpHardware == IntPtr.Zero)
			{
				return false;
			}
			GCHandle hHardware = GCHandle.Alloc(lpHardware, GCHandleType.Pinned);
			bool bRetVal = DeviceWrapApi.Unmanaged_DeviceGetHardwareInfo(lpHardware);
            if (bRetVal)
			{
				hardware = Marshal.ReadInt32(lpHardware);
            }
			hHardware.Free();
			WinCEApi.FreeHLocal(lpHardware);
			return bRetVal;
        }
		/// <summary>
		/// Gets device metrics which can change value over time.
		/// </summary>
		/// <param name="metricId"></param>
		/// <returns></returns>
        public static int GetMetric(Device.PerformanceMetrics metricId)
        {
			return DeviceWrapApi.Unmanaged_DeviceGetMetric((int)metricId);
        }
		/// <summary>
		/// Gets the input type for the specified trigger.
		/// </summary>
		/// <param name="trigger"></param>
		/// <returns></returns>
		public static Device.TriggerInputType GetTriggerType(Device.TriggerId trigger)
		{
			return (Device.TriggerInputType)DeviceWrapApi.Unmanaged_DeviceGetTriggerType((int)trigger);
		}
		/// <summary>
		/// Sets the input type for the specified trigger.
		/// </summary>
		/// <param name="trigger"></param>
		/// <param name="inputType"></param>
		/// <returns></returns>
		public static bool SetTriggerType(Device.TriggerId trigger, Device.TriggerInputType inputType)
		{
			return DeviceWrapApi.Unmanaged_DeviceSetTriggerType((int)trigger, (int)inputType);
		}
		/// <summary>
		/// Gets the version of the terminal API.
		/// </summary>
		/// <returns></returns>
        public static string GetTerminalAPIVersion()
        {
            System.Reflection.Assembly CurrentAssembly;
            System.Reflection.AssemblyName AssemblyName;
			CurrentAssembly = Assembly.GetExecutingAssembly();
            if (CurrentAssembly != null)
            {
                AssemblyName = CurrentAssembly.GetName();
                if (AssemblyName != null)
                {
                    // This is the version of this managed assembly, not the device firmware.
                    return AssemblyName.Version.ToString();

                }
            }
            return string.Empty;
        }
		/// <summary>
		/// Retrieve the current brightness setting for the display.
		/// </summary>
		/// <returns></returns>
        public static Device.DisplayBrightness DisplayGetBkltBrightness()
        {
			return (Device.DisplayBrightness)DeviceWrapApi.Unmanaged_DisplayGetBkltBrightness();
		}
		/// <summary>
		/// Sets the Display brightness.
		/// </summary>
		/// <param name="brightness"></param>
		/// <returns></returns>
		public static Device.DisplayBrightness DisplaySetBkltBrightness(Device.DisplayBrightness brightness)
		{
			// Returns whatever level the native call reports, with Error (-1) on failure.
			return (Device.DisplayBrightness)DeviceWrapApi.Unmanaged_DisplaySetBkltBrightness((int)brightness);
		}
		/// <summary>
		/// Gets the current status of the display backlight.
		/// </summary>
		/// <returns></returns>
		public static Device.DisplayBacklight DisplayGetBkltState()
		{
			return (Device.DisplayBacklight)DeviceWrapApi.Unmanaged_DisplayGetBkltState();
		}
		/// <summary>
		/// Enables or disables the display backlight.
		/// </summary>
		/// <param name="Enable"></param>
		/// <returns></returns>
		public static Device.DisplayBacklight DisplayBkltEnable(Device.DisplayBacklight Enable)
		{
			return (Device.DisplayBacklight)DeviceWrapApi.Unmanaged_DisplayBkltEnable((int)Enable);
		}
		/// <summary>
		/// Gets the OS type
		/// </summary>
		/// <returns></returns>
		[Obsolete("Use GetOSType2 instead")]
		public static Device.OperatingSystem GetOSType()
		{
            return (Device.OperatingSystem)DeviceWrapApi.Unmanaged_DeviceGetOSType();
		}
        /// <summary>
        /// Gets the OS type.
        /// </summary>
        /// <returns>The OS running on the device</returns>
        public static Device.OSType GetOSType2()
        {
            return (Device.OSType)DeviceWrapApi.Unmanaged_DeviceGetOSType();
        }
		/// <summary>
		/// Gets the language the device was configured to use at the time it was last reset.
		/// </summary>
		/// <returns></returns>
		public static Device.Language GetLanguage()
		{
			return (Device.Language)DeviceWrapApi.Unmanaged_DeviceGetLanguage();
		}
		/// <summary>
		/// Resets the device putting it in to the specified mode when it resumes.
		/// </summary>
		/// <param name="bootType"></param>
		/// <returns></returns>
		public static bool Reset(Device.BootType bootType)
		{
			return DeviceWrapApi.Unmanaged_DeviceReset((int)bootType);
		}
        /// <summary>
        /// Gets a bool indicating whether this device is in its cradle.
        /// </summary>
        /// <returns></returns>
		public static bool GetIsInCradle()
		{
			return DeviceWrapApi.Unmanaged_DeviceGetIsInCradle();
		}
		/// <summary>
		/// Enables or disables the Phone radio.
		/// </summary>
		/// <param name="on"></param>
		/// <returns></returns>
        public static bool SetPhonePowerState(bool on)
        {
			return DeviceWrapApi.Unmanaged_PhoneSetPowerState(on);
        }
		/// <summary>
		/// Gets the power state of the Phone radio.
		/// </summary>
		/// <returns></returns>
        public static bool GetPhonePowerStatus()
        {
			return DeviceWrapApi.Unmanaged_PhoneGetPowerStatus();
        }
		/// <summary>
		/// Enables or disables the GPS radio.
		/// </summary>
		/// <param name="on"></param>
		/// <returns></returns>
        public static bool SetGPSPowerState(bool on)
        {
			return DeviceWrapApi.Unmanaged_GPSSetPowerState(on);
        }
		/// <summary>
		/// Gets the power state of the GPS radio.
		/// </summary>
		/// <returns></returns>
        public static bool GetGPSPowerStatus()
        {
            return DeviceWrapApi.Unmanaged_GPSGetPowerStatus();
        }
		/// <summary>
		/// Enables or disables the WiFi radio.
		/// </summary>
		/// <param name="on"></param>
		/// <returns></returns>
        public static bool SetWiFiPowerState(bool on)
        {
			return DeviceWrapApi.Unmanaged_WiFiSetPowerState(on);
        }
		/// <summary>
		/// Gets the power state of the WiFi radio.
		/// </summary>
		/// <returns></returns>
        public static bool GetWiFiPowerStatus()
        {
            return DeviceWrapApi.Unmanaged_WiFiGetPowerStatus();
        }
		public static bool WiFiGetMacAddress(out byte[] macAddress)
		{
			bool bRetVal = false;
			// A MAC address is 6 bytes. On failure, macAddress is still an array of 6 zero bytes
			// and is never null.
			int iMacAddressLen = 6;
			macAddress = new byte[iMacAddressLen];
			IntPtr lpMacAddress = WinCEApi.AllocHLocal(iMacAddressLen);
			if (lpMacAddress == IntPtr.Zero)
			{
				return false;
			}
			GCHandle hMac = GCHandle.Alloc(lpMacAddress, GCHandleType.Pinned);
			bRetVal = DeviceWrapApi.Unmanaged_WiFiGetMacAddress(lpMacAddress);
			if (bRetVal)
			{
				Marshal.Copy(lpMacAddress, macAddress, 0, iMacAddressLen);
			}
			hMac.Free();
			WinCEApi.FreeHLocal(lpMacAddress);
			return bRetVal;
		}
		public static bool WiFiGetRssi(out int rssi)
		{
			bool bRetVal = false;
			rssi = 0;
			int ssizeof = 4;
			IntPtr lpRssi = WinCEApi.AllocHLocal(ssizeof);
			if (lpRssi == IntPtr.Zero)
			{
				return false;
			}
			GCHandle hRssi = GCHandle.Alloc(lpRssi, GCHandleType.Pinned);
			bRetVal = DeviceWrapApi.Unmanaged_WiFiGetRssi(lpRssi);
			if (bRetVal)
			{
				rssi = Marshal.ReadInt32(lpRssi);
			}
			hRssi.Free();
			WinCEApi.FreeHLocal(lpRssi);
			return bRetVal;
		}
		/// <summary>
		/// Retrieve the quality of the signal received by the wireless adapter in dBm.
		/// </summary>
		/// <param name="quality"></param>
		/// <returns></returns>
		public static bool WiFiGetSignalQuality(out uint quality)
		{
			bool bRetVal = false;
			quality = 0;
			int ssizeof = 4;
            IntPtr lpQuality = WinCEApi.AllocHLocal(ssizeof);
            if (lpQuality == IntPtr.Zero)
            {
                return false;
            }
			GCHandle hQuality = GCHandle.Alloc(lpQuality, GCHandleType.Pinned);
			bRetVal = DeviceWrapApi.Unmanaged_WiFiGetSignalQuality(lpQuality);
			if (bRetVal)
			{
				 quality = (uint)Marshal.ReadInt32(lpQuality);
			}
			hQuality.Free();
			WinCEApi.FreeHLocal(lpQuality);
			return bRetVal;
		}
		/// <summary>
		/// Initializes the Bluetooth stack and the serial services.
		/// </summary>
		/// <returns></returns>
		public static bool BtInitialize()
		{
			return DeviceWrapApi.Unmanaged_BtInitialize();
		}
		/// <summary>
		/// Shuts down the Bluetooth serial services.
		/// </summary>
		/// <returns></returns>
		public static bool BtTerminate()
		{
			return DeviceWrapApi.Unmanaged_BtTerminate();
		}
		/// <summary>
		/// Checks the current radio stack status (on or off).
		/// </summary>
		/// <param name="status"></param>
		/// <returns></returns>
		public static bool BtStatus(out bool status)
		{
			status = false;
			int iStatus = 0;
			bool bRetVal = DeviceWrapApi.Unmanaged_BtStatus(ref iStatus);
			// status is derived from iStatus even when the call fails. In that case it keeps the
			// initial 0, which reads as false.
			status = iStatus != 0;
			return bRetVal;
		}
		/// <summary>
		/// Powers the Bluetooth radio ON or OFF.
		/// </summary>
		/// <param name="On"></param>
		/// <returns></returns>
		public static bool BtEnable(bool On)
		{
			return DeviceWrapApi.Unmanaged_BtEnable(On);
		}
		/// <summary>
		/// Gets the number of current pairings.		
		/// </summary>
		/// <returns>The number of current pairings</returns>
		public static int BtGetPairingCount()
		{
			return DeviceWrapApi.Unmanaged_BtGetPairingCount();
		}
		/// <summary>
		/// Gets the pairing information array.
		/// </summary>
		/// <param name="PairCount">Number of pairs</param>
		/// <returns>An instance of a class Device.BTPair that contains the addresss, the name and the port for the desired pair\0.</returns>
		public static BTPair BtGetPairingInfo(int PairCount)
		{
			return DeviceWrapApi.InternalBtGetPairingInfo(PairCount);
		}	
		/// <summary>
		/// Discover available serial devices of any class and information on each
		/// responding device.		
		/// </summary>
		/// <returns>An array of Device.BTDevice structures.</returns>
		public static BTDevice[] BtDiscoverSerialDevices()
		{
			int i = 0;
			int cLocalDevice;
			BTDevice[] btDevList = null;
			// Room for an 8-byte header plus 15 device records: 8 + 552 * 15 = 8288 bytes. The
			// count read from the header is not checked against 15, so a larger count would read
			// past the copied array.
			const int cb = 8 + size_BT_DEVICE * 15;
			IntPtr lpTemp = WinCEApi.AllocHLocal(cb);
			if (lpTemp == IntPtr.Zero)
			{
                return btDevList;				
			}
			GCHandle tmpPtr = GCHandle.Alloc(lpTemp, GCHandleType.Pinned);
			if (DeviceWrapApi.Unmanaged_BtDiscoverSerialDevices(lpTemp))
			{
				byte[] recArray = new byte[cb];
				Marshal.Copy(lpTemp, recArray, 0, cb);
				// The first four bytes of the header are the number of devices found. When the
				// count is zero, null is returned, the same as when discovery fails.
				cLocalDevice = (int)BitConverter.ToUInt32(recArray, 0);
                if (cLocalDevice > 0)
                {
                    BTDevice[] btd = new BTDevice[cLocalDevice];
                    for (i = 0; i < cLocalDevice; i++)
                    {
						// Each record holds, in order, a UTF-16 name of size_Name bytes, a 64-bit
						// address, a UTF-16 address string of size_AddrStr bytes and a 32-bit
						// class-of-device value. The offsets are name 0, address 512, address
						// string 520 and class 548, which together fill the 552-byte record.
						btd[i] = new BTDevice(GetString(recArray, GetOffset(i, 0), size_Name),
							BitConverter.ToUInt64(recArray, GetOffset(i, size_Name)),
							GetString(recArray, GetOffset(i, size_Name + 8), size_AddrStr),
							BitConverter.ToUInt32(recArray, GetOffset(i, size_Name + 8 + size_AddrStr)));
                    }
                    btDevList = btd;
				}
            }
			tmpPtr.Free();
			WinCEApi.FreeHLocal(lpTemp);
			return btDevList;
		}
		/// <summary>
		/// Create a pairing between this device and a remote device.
		/// </summary>
		/// <param name="addrStr">The remote devices's 12-digit address</param>
		/// <param name="portIndex"></param>
		/// <returns></returns>
		public static bool BtCreateSerialPairing(char[] addrStr, int portIndex)
		{
			return DeviceWrapApi.Unmanaged_BtCreateSerialPairing(addrStr, portIndex);
		}
		/// <summary>
		/// Clears a pairing between this device and a remote device.
		/// </summary>
		/// <param name="addrStr"></param>
		/// <returns></returns>
		public static bool BtClearSerialPairing(char[] addrStr)
		{
			return DeviceWrapApi.Unmanaged_BtClearSerialPairing(addrStr);
		}
		/// <summary>
		/// Clear all pairings between this device and any other device.
		/// </summary>
		/// <returns></returns>
		public static bool BtClearAllPairings()
		{
			return DeviceWrapApi.Unmanaged_BtClearAllPairings();
		}

        /// <summary>
        /// Packs a DLKeys value into the 16-bit form used by the custom key table. The low byte
        /// holds the virtual key code, and bits 0x8000, 0x4000 and 0x2000 hold Shift, Control and
        /// Alt. Example: Keys.A | Shift (0x10041) packs to 0x8041. Any other high bits of Key are
        /// dropped.
        /// </summary>
        internal static ushort PackDLKey(Device.DLKeys Key)
        {
			ushort packedKey = 0;
			packedKey = (ushort)((int)Key & 0xFF);
			if ((Key & Device.DLKeys.ShiftMod) != 0)
			{
				packedKey |= 0x8000;
			}
			if ((Key & Device.DLKeys.ControlMod) != 0)
			{
				packedKey |= 0x4000;
			}
			if ((Key & Device.DLKeys.AltMod) != 0)
			{
				packedKey |= 0x2000;
			}
			return packedKey;
        }
        /// <summary>
        /// Inverse of PackDLKey. The low byte becomes the key code and the three high bits become
        /// the managed Shift, Control and Alt flags. Other bits of the packed value are ignored.
        /// </summary>
        internal static Device.DLKeys UnpackDLKey(ushort Key)
        {
			Device.DLKeys dlKey = Device.DLKeys.None;
			dlKey = (Device.DLKeys)(Key & 0xFF);
			if ((Key & 0x8000) != 0)
			{
				dlKey |= Device.DLKeys.ShiftMod;
			}
			if ((Key & 0x4000) != 0)
			{
				dlKey |= Device.DLKeys.ControlMod;
			}
			if ((Key & 0x2000) != 0)
			{
				dlKey |= Device.DLKeys.AltMod;
			}
            return dlKey;
        }
        internal static int GetOffset(int index, int offset)
        {
            // Layout of the discovery buffer: an 8-byte header, then fixed-size records of
            // size_BT_DEVICE bytes each. Example: record 2 at offset 40 is 8 + 2 * 552 + 40 =
            // 1152.
            return 8 + (index * size_BT_DEVICE + offset);
        }
		internal static string GetString(byte[] data, int index, int length)
		{
			// Decodes length bytes as UTF-16 units, so length must be even. Example: 28 bytes give
			// 14 chars. Trailing NULs are kept in the string, because nothing trims them.
			char[] c = new char[length / 2];
			Array.Clear(c, 0, c.Length);
			int i = index;
			int j = 0;
			while (i < index + length)
			{
				c[j] = BitConverter.ToChar(data, i);
				i += 2;
				j++;
			}
            string str = new string(c);
            return str;
		}

		/// <summary>
		/// Structure containing one acceleration sample.
		/// </summary>
		public struct AccData
		{
			/// <summary>
			/// Number of milliseconds from system start.
			/// </summary>
			public uint timeStampMs;
			/// <summary>
			/// Acceleration in axis-X.
			/// </summary>
			public float x;
			/// <summary>
			/// Acceleration in axis-Y.
			/// </summary>
			public float y;
			/// <summary>
			/// Acceleration in axis-Z.
			/// </summary>
			public float z;
		}

		/// <summary>
		/// Instances are used to notify a new data value.
		/// </summary>
		public sealed class AccEventArgs : EventArgs
		{
			Device.AccData accData;
			public AccEventArgs(Device.AccData data)
			{
				accData = data;
			}

			/// <summary>
			/// One data value. See <see cref="Device.AccData">Device.AccData</see>.
			/// </summary>
			public Device.AccData Data
			{
				get { return accData; }
			}
		}

		/// <summary>
		/// Delegate which is performed when data are ready.
		/// </summary>
		public delegate void AccDataReady(object sender, Device.AccEventArgs e);

		/// <summary>
		/// Starts and provides notification of changes in acceleration.
		/// </summary>
		public sealed class AccStream : IDisposable
		{
			bool enable;
			uint sampleInterval;

			IntPtr hAcc;

			AccMessageWnd msgWnd;

			readonly object _locker = new object();

			readonly string deviceName = "DGS1:";

			bool disposed = false;

			public event AccDataReady DataReady;

			/// <summary>
			///  Constructor.
			/// </summary>
			/// <param name="interval">Sampling interval, in milliseconds.</param>
			public AccStream(uint interval)
			{
				// The message window must exist before the sensor is opened, because the start
				// call needs its Hwnd.
				msgWnd = new AccMessageWnd(this);
				OpenAccelerometer(interval, false);
			}

			/// <summary>
			///  Constructor.
			/// </summary>
			public AccStream()
			{
				msgWnd = new AccMessageWnd(this);
				OpenAccelerometer(0, false);
			}

			void OnDataReady(Device.AccEventArgs accArg)
			{
				// Reads the event field atomically into a local, so a handler removed on another
				// thread between the null check and the call cannot cause a null invocation.
				Device.AccDataReady handler = Interlocked.CompareExchange(ref DataReady, null, null);
				if (handler != null)
				{
					handler(this, accArg);
				}
			}

			/// <summary>
			/// Called from the message window when a sample notification arrives. After Dispose it
			/// does nothing, so late messages do not touch the closed handle.
			/// </summary>
			internal void OnSampleEvent()
			{
				if (disposed)
				{
					return;
				}

                AccData accData = new AccData();
				// The result of the read is ignored, so a failed read still raises DataReady with
				// a zeroed sample.
				DeviceWrapApi.Unmanaged_AccelerometerRead(hAcc, ref accData);
                Device.AccEventArgs accEvent = new Device.AccEventArgs(accData);
				 OnDataReady(accEvent);
			}

			/// <summary>
			/// The constructors always pass start = false, so sampling only begins when Enable is
			/// set to true. MissingMethodException, raised when the native entry point is absent,
			/// is converted into ApplicationException.
			/// </summary>
			void OpenAccelerometer(uint interval, bool start)
			{
				sampleInterval = interval;
				enable = start;
				try
				{
					hAcc = DeviceWrapApi.Unmanaged_AccelerometerOpen(deviceName);
					if (hAcc == IntPtr.Zero)
					{
						throw new ApplicationException("Unable to open a handle to an accelerometer.");
					}
					// 0x0400 is the window message id that the driver posts to msgWnd for each
					// sample.
					if (enable && !DeviceWrapApi.Unmanaged_AccelerometerStartMsg(hAcc, sampleInterval, msgWnd.Hwnd, 0x0400))
					{
						throw new ApplicationException("Error starting the accelerometer sampling.");
					}
				}
				catch (MissingMethodException)
				{
					throw new ApplicationException("Device Firmware version does not support the Accelerometer API.");
				}
			}

			/// <summary>
			/// Gets or sets the acquisition status. True means that data are acquired.
			/// </summary>
			public bool Enable
			{
				get { return enable; }
				set
				{
					if (disposed)
					{
						throw new ObjectDisposedException("Device.AccStream");
					}

					lock (_locker)
					{
						// Setting the current value again is a no-op and makes no native call.
						if (value != enable)
						{
							if (hAcc == IntPtr.Zero || msgWnd == null)
							{
								throw new ApplicationException("Initialization Error.");
							}
							// enable is updated before the native call, so if starting or stopping
							// throws, the flag already holds the requested state.
							enable = value;
							if (enable)
							{
								if (!DeviceWrapApi.Unmanaged_AccelerometerStartMsg(hAcc, sampleInterval, msgWnd.Hwnd, 0x0400))
								{
									throw new ApplicationException("Error starting the accelerometer sampling.");
								}
							}
							else
							{
								if (!DeviceWrapApi.Unmanaged_AccelerometerStop(hAcc))
								{
									throw new ApplicationException("Error stopping the accelerometer sampling.");
								}
							}
						}
					}
				}
			}

			/// <summary>
			/// Gets or sets the acquisition sampling interval, in milliseconds.
			/// </summary>
			public uint Interval
			{
				get { return sampleInterval; }
				set
				{
					if (disposed)
					{
						throw new ObjectDisposedException("Device.AccStream");
					}

					lock (_locker)
					{
						// When sampling is active, a new interval takes effect by stopping and
						// restarting. When it is not active, the value is only stored and is used
						// by the next start.
						if (value != sampleInterval)
						{
							sampleInterval = value;
							if (enable)
							{
								if (hAcc == IntPtr.Zero || msgWnd == null)
								{
									throw new ApplicationException("Initialization Error.");
								}

								if (!DeviceWrapApi.Unmanaged_AccelerometerStop(hAcc))
								{
									throw new ApplicationException("Error stopping the accelerometer sampling.");
								}

								// If the restart below fails, enable stays false, which matches
								// the stopped sensor.
								enable = false;

								if (!DeviceWrapApi.Unmanaged_AccelerometerStartMsg(hAcc, sampleInterval, msgWnd.Hwnd, 0x0400))
								{
									throw new ApplicationException("Error starting the accelerometer sampling.");
								}
								enable = true;
							}
						}
					}
				}
			}


			public void Dispose()
			{
				Dispose(true);
				System.GC.SuppressFinalize(this);
			}

			private void Dispose(bool disposing)
			{
				if (disposed)
				{
					return;
				}

				// Stop comes before close, and the handle is zeroed so a repeated call cannot
				// reuse it.
				if (hAcc != IntPtr.Zero)
				{
					DeviceWrapApi.Unmanaged_AccelerometerStop(hAcc);
					DeviceWrapApi.Unmanaged_AccelerometerClose(hAcc);
					WinCEApi.Win32_CloseHandle(hAcc);
					hAcc = IntPtr.Zero;
				}

				if (msgWnd != null)
				{
					msgWnd.Dispose();
				}
				disposed = true;
			}

			/// <summary>
			/// The finalizer also runs the full cleanup, including disposing msgWnd, because
			/// Dispose(bool) does not check the disposing flag.
			/// </summary>
			~AccStream()
			{
				Dispose(false);
			}
		}
        #region helper classes

		/// <summary>
		/// Simple class to hold Version information.
		/// </summary>
		public sealed class DLVersionInfo
        {
			public string Label;
			public string Version;
			public DLVersionInfo(string sLabel, string sVersion)
			{
				Label = sLabel;
				Version = sVersion;
			}
		}
		/// <summary>
		/// Simple structure to hold Battery Information.
		/// </summary>
		public sealed class BatteryInfo
		{
			public BatteryInfo()
			{
			}
			public uint Capacity;
			public ushort Year;
			public ushort Week;
            public string SerialNumber;
            public string Manufacturer;
        }
		/// <summary>
		/// Simple structure to hold Bluetooth Pairing Information.
		/// </summary>
		public sealed class BTPair
        {
			public BTPair()
			{
			}
			public BTPair(ulong[] bt_addr, uint[] cod, string[] addrstr, string[] name, bool[] auth, bool[] encrypt, string[] port, int[] portindex, Device.BTDirect[] direction)
			{
				// Every source array must hold at least 15 elements, or this throws
				// IndexOutOfRangeException.
				for (int i = 0; i < 15; i++)
				{
					this.addrstr[i] = addrstr[i];
					this.name[i] = name[i];
					this.port[i] = port[i];
			        this.bt_addr[i] = bt_addr[i];
			        this.cod[i] = cod[i];
			        this.auth[i] = auth[i];
			        this.encrypt[i] = encrypt[i];
			        this.portindex[i] = portindex[i];
			        this.direction[i] = direction[i];
				}
			}
			public ulong[] BT_Addr
			{  
				get{return this.bt_addr;}
			}
            public uint[] COD
            {
                get { return this.cod; }
            }

            public string[] AddrStr
			{  
				get{return this.addrstr;}
			}
			public string[] Name
			{  
				get{return this.name;}
			}
			public bool[] Auth
			{  
				get{return this.auth;}
			}
			public bool[] Encrypt
			{  
				get{return this.encrypt;}
			}
			public string[] Port
			{  
				get{return this.port;}
			}
            public int[] PortIndex
            {
                get { return this.portindex; }
            }
            public Device.BTDirect[] Direction
            {  
				get{return this.direction;}
			}
			private ulong[] bt_addr = new ulong[15];
			private uint[] cod = new uint[15];
			private string[] addrstr = new string[15];
			private string[] name = new string[15];
			private bool[] auth = new bool[15];
			private bool[] encrypt = new bool[15];
			private string[] port = new string[15];
			private int[] portindex = new int[15];
			private Device.BTDirect[] direction = new Device.BTDirect[15];
		}

		/// <summary>
		/// Simple class to hold BT Device Information.
		/// </summary>
		public sealed class BTDevice
        {
            BTDevice()
			{
			}
			public BTDevice(string name, ulong addr, string addrstr, uint cod)
			{
				this.name = name;
				this.addr = addr;
				this.addrstr = addrstr;
				this.cod = cod;
			}
			public ulong Addr
			{  
				get{return this.addr;}
			}
            public uint COD
            {
                get { return this.cod; }
            }

			public string AddrStr
			{  
				get{return this.addrstr;}
			}			
			public string Name
			{  
				get{return this.name;}
			}
			
			private string name;
			private ulong addr;
			private string addrstr;
			private uint cod;
		}
		#endregion

		/// <summary>
		/// Identifies the hardware options installed on the device
		/// </summary>
		[Flags]
		public enum HardwareOptions : uint
		{
			/// <summary>
			/// Bluetooth
			/// </summary>
			Bluetooth = 0x0001,
			/// <summary>
			/// Camera
			/// </summary>
			Camera = 0x0002,
			/// <summary>
			/// GPS
			/// </summary>
			GPS = 0x0004,
			/// <summary>
			/// Wireless WAN (CDMA)
			/// </summary>
			WWAN = 0x0008,
			/// <summary>
			/// Device vibrator
			/// </summary>
			Vibrator = 0x0010,
			/// <summary>
			/// Device includes a Gyroscope
			/// </summary>
			[Obsolete("Use Accelerometer")]
			GSensor = 0x0020,
			/// <summary>
			/// Device includes an Accelerometer
			/// </summary>
			Accelerometer = 0x0020
		}

		/// <summary>
		/// Identifies the available metrics
		/// </summary>
		public enum PerformanceMetrics
		{
			/// <summary>
			/// Number of battery charge and discharge cycles.
			/// </summary>
			Battery_Age = 0
		}
		/// <summary>
		/// Identifies the available models
		/// </summary>
		public enum DeviceModel : int
		{
			/// <summary>
			/// Velrara ELF
			/// </summary>
			Elf = 6,
			/// <summary>
			/// Velrara Falcon X3
			/// </summary>
			Falcon_X3 = 7,
			/// <summary>
			/// Velrara LYNX
			/// </summary>
			Lynx = 8,
			/// <summary>
			/// Velrara Joya
			/// </summary>
			Joya = 9,
            /// <summary>
            /// Velrara Skorpio X3
            /// </summary>
            Skorpio_X3 = 10,
			/// <summary>
			/// Velrara DH60
			/// </summary>
			DH60 = 11,
			/// <summary>
			/// Velrara Falcon X3+
			/// </summary>
			Falcon_X3_Plus = 13,
			/// <summary>
			/// Error.
			/// </summary>
			Error = -1
		}
		/// <summary>
		/// Identifies the different keyboard types
		/// </summary>
		public enum KbdType: int
		{
			/// <summary>
			/// Error
			/// </summary>
			KeyError = -1,
            /// <summary>
            /// No Keypad
            /// </summary>
            KeyNone = 0,
            /// <summary>
			/// 5-key & 12-key Numeric Keypad
			/// </summary>
			KeyNumeric,
			/// <summary>
			/// 24-key & 43-key Alpha-numeric Keypad
			/// </summary>
			KeyAlphaNumeric = 2,
			/// <summary>
			/// 52-key Front Qwerty Keypad
			/// </summary>
			KeyQwerty = 3
        }
        /// <summary>
        /// Identifies the different multiple letter tap delay settings.
        /// </summary>
        public enum KbdMultitapDelay
        {
            /// <summary>
            /// 165ms.
            /// </summary>
            Delay165 = 0,
            /// <summary>
            /// 220ms.
            /// </summary>
            Delay220 = 1,
            /// <summary>
            /// 275ms.
            /// </summary>
            Delay275 = 2,
            /// <summary>
            /// 330 ms.
            /// </summary>
            Delay330 = 3,
            /// <summary>
            /// 385 ms.
            /// </summary>
            Delay385 = 4,
            /// <summary>
            /// 440 ms
            /// </summary>
            Delay440 = 5,
            /// <summary>
            /// 495 ms.
            /// </summary>
            Delay495 = 6,
            /// <summary>
            /// 550 ms.
            /// </summary>
            Delay550 = 7,
            /// <summary>
            /// 605 ms.
            /// </summary>
            Delay605 = 8,
            /// <summary>
            /// 660 ms.
            /// </summary>
            Delay660 = 9,
            /// <summary>
            /// Error
            /// </summary>
            DelayError = -1
        }
        /// <summary>
        /// Identifies the error conditions for a remap keyboard operation.
        /// </summary>
        public enum KbdRemapError
        {
            /// <summary>
            /// Opening of keyboard data file error
            /// </summary>
            FileOpenError = -10,
            /// <summary>
            /// Invalidity of keyboard file
            /// </summary>
            FileSignatureError = -20,
            /// <summary>
            /// Data corruption in keyboard data file
            /// </summary>
            CheckSumError = -30,
            /// <summary>
            /// Size larger than 64kb
            /// </summary>
            FileSizeError = -40,
            /// <summary>
            /// Keyboard data of older version
            /// </summary>
            VersionError = -50,
            /// <summary>
            /// Keyboard model mismatch
            /// </summary>
            KeypadError = -60,
            /// <summary>
            /// Error in writing to keyboard file
            /// </summary>
            TableLoadError = -70,
            /// <summary>
            /// Success.
            /// </summary>
            RemapSuccess = 0,
            /// <summary>
            /// Already calling Keybd_LoadKeymap().
            /// </summary>
            RemapBusy = 1
        }
		/// <summary>
		/// Identifies the keys on the keyboard 
		/// </summary>
		[FlagsAttribute()]
        public enum DLKeys: int
        {
            /// <summary>
            /// <see cref="Keys.None">Keys.None</see>
            /// </summary>
            None = (int)Keys.None,
            /// <summary>
            /// <see cref="Keys.Cancel">Keys.Cancel</see>
            /// </summary>
            Cancel = (int)Keys.Cancel,
            /// <summary>
            /// <see cref="Keys.Back">Keys.Back</see>
            /// </summary>
            Backspace = (int)Keys.Back,
            /// <summary>
            /// <see cref="Keys.Tab">Keys.Tab</see>
            /// </summary>
            Tab = (int)Keys.Tab,
            /// <summary>
            /// <see cref="Keys.Clear">Keys.Clear</see>
            /// </summary>
            Clear = (int)Keys.Clear,
            /// <summary>
            /// <see cref="Keys.Return">Keys.Return</see>
            /// </summary>
            Return = (int)Keys.Return,
            /// <summary>
            /// <see cref="Keys.Return">Keys.Return</see>
            /// </summary>
            Enter = (int)Keys.Return,
            /// <summary>
            /// <see cref="Keys.ShiftKey">Keys.ShiftKey</see>
            /// </summary>
            ShiftKey = (int)Keys.ShiftKey,
            /// <summary>
            /// <see cref="Keys.ControlKey">Keys.ControlKey</see>
            /// </summary>
            ControlKey = (int)Keys.ControlKey,
            /// <summary>
            /// <see cref="Keys.Menu">Keys.Menu</see>
            /// </summary>
            Menu = (int)Keys.Menu,
            /// <summary>
            /// <see cref="Keys.Menu">Keys.Menu</see>
            /// </summary>
            AltKey = (int)Keys.Menu,
            /// <summary>
            /// <see cref="Keys.Pause">Keys.Pause</see>
            /// </summary>
            Pause = (int)Keys.Pause,
            /// <summary>
            /// <see cref="Keys.Capital">Keys.Capital</see>
            /// </summary>
            Capital = (int)Keys.Capital,
            /// <summary>
            /// <see cref="Keys.CapsLock">Keys.CapsLock</see>
            /// </summary>
            CapsLock = (int)Keys.CapsLock,
            /// <summary>
            /// <see cref="Keys.Escape">Keys.Escape</see>
            /// </summary>
            Escape = (int)Keys.Escape,
            /// <summary>
            /// <see cref="Keys.Space">Keys.Space</see>
            /// </summary>
            Space = (int)Keys.Space,
            /// <summary>
            /// <see cref="Keys.Prior">Keys.Prior</see>
            /// </summary>
            Prior = (int)Keys.Prior,
            /// <summary>
            /// <see cref="Keys.Prior">Keys.Prior</see>
            /// </summary>
            PageUp = (int)Keys.Prior,
            /// <summary>
            /// <see cref="Keys.Next">Keys.Next</see>
            /// </summary>
            Next = (int)Keys.Next,
            /// <summary>
            /// <see cref="Keys.Next">Keys.Next</see>
            /// </summary>
            PageDown = (int)Keys.Next,
            /// <summary>
            /// <see cref="Keys.End">Keys.End</see>
            /// </summary>
            End = (int)Keys.End,
            /// <summary>
            /// <see cref="Keys.Home">Keys.Home</see>
            /// </summary>
            Home = (int)Keys.Home,
            /// <summary>
            /// <see cref="Keys.Left">Keys.Left</see>
            /// </summary>
            Left = (int)Keys.Left,
            /// <summary>
            /// <see cref="Keys.Up">Keys.Up</see>
            /// </summary>
            Up = (int)Keys.Up,
            /// <summary>
            /// <see cref="Keys.Right">Keys.Right</see>
            /// </summary>
            Right = (int)Keys.Right,
            /// <summary>
            /// <see cref="Keys.Down">Keys.Down</see>
            /// </summary>
            Down = (int)Keys.Down,
            /// <summary>
            /// <see cref="Keys.Select">Keys.Select</see>
            /// </summary>
            FieldExit = (int)Keys.Select,
            /// <summary>
            /// <see cref="Keys.Snapshot">Keys.Snapshot</see>
            /// </summary>
            Snapshot = (int)Keys.Snapshot,
            /// <summary>
            /// <see cref="Keys.Snapshot">Keys.Snapshot</see>
            /// </summary>
            PrintScreen = (int)Keys.Snapshot,
            /// <summary>
            /// <see cref="Keys.Insert">Keys.Insert</see>
            /// </summary>
            Insert = (int)Keys.Insert,
            /// <summary>
            /// <see cref="Keys.Delete">Keys.Delete</see>
            /// </summary>
            Delete = (int)Keys.Delete,
            /// <summary>
            /// <see cref="Keys.Help">Keys.Help</see>
            /// </summary>
            Help = (int)Keys.Help,
            /// <summary>
            /// <see cref="Keys.D0">Keys.D0</see>
            /// </summary>
            D0 = (int)Keys.D0,
            /// <summary>
            /// <see cref="Keys.D1">Keys.D1</see>
            /// </summary>
            D1 = (int)Keys.D1,
            /// <summary>
            /// <see cref="Keys.D2">Keys.D2</see>
            /// </summary>
            D2 = (int)Keys.D2,
            /// <summary>
            /// <see cref="Keys.D3">Keys.D3</see>
            /// </summary>
            D3 = (int)Keys.D3,
            /// <summary>
            /// <see cref="Keys.D4">Keys.D4</see>
            /// </summary>
            D4 = (int)Keys.D4,
            /// <summary>
            /// <see cref="Keys.D5">Keys.D5</see>
            /// </summary>
            D5 = (int)Keys.D5,
            /// <summary>
            /// <see cref="Keys.D6">Keys.D6</see>
            /// </summary>
            D6 = (int)Keys.D6,
            /// <summary>
            /// <see cref="Keys.D7">Keys.D7</see>
            /// </summary>
            D7 = (int)Keys.D7,
            /// <summary>
            /// <see cref="Keys.D8">Keys.D8</see>
            /// </summary>
            D8 = (int)Keys.D8,
            /// <summary>
            /// <see cref="Keys.D9">Keys.D9</see>
            /// </summary>
            D9 = (int)Keys.D9,
            /// <summary>
            /// <see cref="Keys.A">Keys.A</see>
            /// </summary>
            A = (int)Keys.A,
            /// <summary>
            /// <see cref="Keys.B">Keys.B</see>
            /// </summary>
            B = (int)Keys.B,
            /// <summary>
            /// <see cref="Keys.C">Keys.C</see>
            /// </summary>
            C = (int)Keys.C,
            /// <summary>
            /// <see cref="Keys.D">Keys.D</see>
            /// </summary>
            D = (int)Keys.D,
            /// <summary>
            /// <see cref="Keys.E">Keys.E</see>
            /// </summary>
            E = (int)Keys.E,
            /// <summary>
            /// <see cref="Keys.F">Keys.F</see>
            /// </summary>
            F = (int)Keys.F,
            /// <summary>
            /// <see cref="Keys.G">Keys.G</see>
            /// </summary>
            G = (int)Keys.G,
            /// <summary>
            /// <see cref="Keys.H">Keys.H</see>
            /// </summary>
            H = (int)Keys.H,
            /// <summary>
            /// <see cref="Keys.I">Keys.I</see>
            /// </summary>
            I = (int)Keys.I,
            /// <summary>
            /// <see cref="Keys.J">Keys.J</see>
            /// </summary>
            J = (int)Keys.J,
            /// <summary>
            /// <see cref="Keys.K">Keys.K</see>
            /// </summary>
            K = (int)Keys.K,
            /// <summary>
            /// <see cref="Keys.L">Keys.L</see>
            /// </summary>
            L = (int)Keys.L,
            /// <summary>
            /// <see cref="Keys.M">Keys.M</see>
            /// </summary>
            M = (int)Keys.M,
            /// <summary>
            /// <see cref="Keys.N">Keys.N</see>
            /// </summary>
            N = (int)Keys.N,
            /// <summary>
            /// <see cref="Keys.O">Keys.O</see>
            /// </summary>
            O = (int)Keys.O,
            /// <summary>
            /// <see cref="Keys.P">Keys.P</see>
            /// </summary>
            P = (int)Keys.P,
            /// <summary>
            /// <see cref="Keys.Q">Keys.Q</see>
            /// </summary>
            Q = (int)Keys.Q,
            /// <summary>
            /// <see cref="Keys.R">Keys.R</see>
            /// </summary>
            R = (int)Keys.R,
            /// <summary>
            /// <see cref="Keys.S">Keys.S</see>
            /// </summary>
            S = (int)Keys.S,
            /// <summary>
            /// <see cref="Keys.T">Keys.T</see>
            /// </summary>
            T = (int)Keys.T,
            /// <summary>
            /// <see cref="Keys.U">Keys.U</see>
            /// </summary>
            U = (int)Keys.U,
            /// <summary>
            /// <see cref="Keys.V">Keys.V</see>
            /// </summary>
            V = (int)Keys.V,
            /// <summary>
            /// <see cref="Keys.W">Keys.W</see>
            /// </summary>
            W = (int)Keys.W,
            /// <summary>
            /// <see cref="Keys.X">Keys.X</see>
            /// </summary>
            X = (int)Keys.X,
            /// <summary>
            /// <see cref="Keys.Y">Keys.Y</see>
            /// </summary>
            Y = (int)Keys.Y,
            /// <summary>
            /// <see cref="Keys.Z">Keys.Z</see>
            /// </summary>
            Z = (int)Keys.Z,
            /// <summary>
            /// <see cref="Keys.LWin">Keys.LWin</see>
            /// </summary>
            Win = (int)Keys.LWin,
            /// <summary>
            /// <see cref="Keys.F1">Keys.F1</see>
            /// </summary>
            F1 = (int)Keys.F1,
            /// <summary>
            /// <see cref="Keys.F2">Keys.F2</see>
            /// </summary>
            F2 = (int)Keys.F2,
            /// <summary>
            /// <see cref="Keys.F3">Keys.F3</see>
            /// </summary>
            F3 = (int)Keys.F3,
            /// <summary>
            /// <see cref="Keys.F4">Keys.F4</see>
            /// </summary>
            F4 = (int)Keys.F4,
            /// <summary>
            /// <see cref="Keys.F5">Keys.F5</see>
            /// </summary>
            F5 = (int)Keys.F5,
            /// <summary>
            /// <see cref="Keys.F6">Keys.F6</see>
            /// </summary>
            F6 = (int)Keys.F6,
            /// <summary>
            /// <see cref="Keys.F7">Keys.F7</see>
            /// </summary>
            F7 = (int)Keys.F7,
            /// <summary>
            /// <see cref="Keys.F8">Keys.F8</see>
            /// </summary>
            F8 = (int)Keys.F8,
            /// <summary>
            /// <see cref="Keys.F9">Keys.F9</see>
            /// </summary>
            F9 = (int)Keys.F9,
            /// <summary>
            /// <see cref="Keys.F10">Keys.F10</see>
            /// </summary>
            F10 = (int)Keys.F10,
            /// <summary>
            /// <see cref="Keys.F11">Keys.F11</see>
            /// </summary>
            F11 = (int)Keys.F11,
            /// <summary>
            /// <see cref="Keys.F12">Keys.F12</see>
            /// </summary>
            F12 = (int)Keys.F12,
            /// <summary>
            /// <see cref="Keys.F13">Keys.F13</see>
            /// </summary>
            F13 = (int)Keys.F13,
            /// <summary>
            /// <see cref="Keys.F14">Keys.F14</see>
            /// </summary>
            F14 = (int)Keys.F14,
            /// <summary>
            /// <see cref="Keys.F15">Keys.F15</see>
            /// </summary>
            F15 = (int)Keys.F15,
            /// <summary>
            /// <see cref="Keys.F16">Keys.F16</see>
            /// </summary>
            F16 = (int)Keys.F16,
            /// <summary>
            /// <see cref="Keys.F17">Keys.F17</see>
            /// </summary>
            F17 = (int)Keys.F17,
            /// <summary>
            /// <see cref="Keys.F18">Keys.F18</see>
            /// </summary>
            F18 = (int)Keys.F18,
            /// <summary>
            /// <see cref="Keys.F19">Keys.F19</see>
            /// </summary>
            F19 = (int)Keys.F19,
            /// <summary>
            /// <see cref="Keys.F20">Keys.F20</see>
            /// </summary>
            F20 = (int)Keys.F20,
            /// <summary>
            /// <see cref="Keys.F21">Keys.F21</see>
            /// </summary>
            F21 = (int)Keys.F21,
            /// <summary>
            /// <see cref="Keys.F22">Keys.F22</see>
            /// </summary>
            F22 = (int)Keys.F22,
            /// <summary>
            /// <see cref="Keys.F23">Keys.F23</see>
            /// </summary>
            F23 = (int)Keys.F23,
            /// <summary>
            /// <see cref="Keys.F24">Keys.F24</see>
            /// </summary>
            F24 = (int)Keys.F24,
            /// <summary>
            /// <see cref="Keys.Attn">Keys.Attn</see>
            /// </summary>
            Attn = (int)Keys.Attn,
            /// <summary>
            /// <see cref="Keys.Crsel">Keys.Crsel</see>
            /// </summary>
            FieldPlus = (int)Keys.Crsel,
            /// <summary>
            /// <see cref="Keys.Exsel">Keys.Exsel</see>
            /// </summary>
            FieldMinus = (int)Keys.Exsel,
            /// <summary>
            ///  Blue Shift key
            /// </summary>
            Blue = 42,
            /// <summary>
            ///  Keyboard lock key
            /// </summary>
            KeyboardLock = 227,
            /// <summary>
            ///  Yellow Shift key
            /// </summary>
            Yellow = 228,
            /// <summary>
            ///  Push to talk key
            /// </summary>
            PushToTalk = 230,
            /// <summary>
			///  Backlight Toggle key
			/// </summary>
			BacklightToggle = 233,
            /// <summary>
            ///  Software Input Panel key
            /// </summary>
            SIP = 234,
            /// <summary>
			///  Volume up key
			/// </summary>
			VolumeUp = 237,
			/// <summary>
			///  Volume down key
			/// </summary>
			VolumeDown = 238,
			/// <summary>
			///  Backlight level Up key
			/// </summary>
			BacklightUp = 239,
			/// <summary>
			///  Backlight level Down key
			/// </summary>
			BacklightDown = 240,
			/// <summary>
			///  ';' key
			/// </summary>
			Semicolon = 186,
			/// <summary>
			///  '+' key
			/// </summary>
			Plus = 187,
			/// <summary>
			///  ',' key
			/// </summary>
			Comma = 188,
			/// <summary>
			///  '-' key
			/// </summary>
			Minus = 189,
			/// <summary>
			///  '.' key
			/// </summary>
			Period = 190,
			/// <summary>
			///  '?' key
			/// </summary>
			Question = 191,
			/// <summary>
			///  '~' key
			/// </summary>
			Tilde = 192,
			/// <summary>
			///  '[' key
			/// </summary>
			OpenBrackets = 219,
			/// <summary>
			///  '|' key
			/// </summary>
			Pipe = 220,
			/// <summary>
			///  ']' key
			/// </summary>
			CloseBrackets = 221,
			/// <summary>
			///  ''' key
			/// </summary>
			Quotes = 222,
			/// <summary>
			///  Roller up key
			/// </summary>
			RollPlus = 249,
			/// <summary>
			///  Roller down key
			/// </summary>
			RollMinus = 253,
			/// <summary>
			/// Mask and modifier values taken from Keys. Only ShiftMod, AltMod and ControlMod
			/// survive PackDLKey, in bits 0x8000, 0x2000 and 0x4000 of the packed form.
			/// </summary>
			KeyCode = (int)Keys.KeyCode,
			Modifiers = (int)Keys.Modifiers,
			
			ShiftMod = (int)Keys.Shift,
			AltMod = (int)Keys.Alt,
			ControlMod = (int)Keys.Control
        }
        /// <summary>
		/// Identifies the state of modifier keys on a keyboard. AND the value currently 
		/// read from the device driver with these values to determine the state of the 
		/// modifier keys.
		/// </summary>
		[FlagsAttribute()]
		public enum KbdState : uint
		{
			/// <summary>
			/// Each modifier has a pair of bits, a Down bit for the key being held and an On bit
			/// for the latched state.
			/// </summary>
			BlueDown 	= 0x00000001,
			BlueOn	= 0x00000002,
			ShiftDown 	= 0x00000004,
			ShiftOn 	= 0x00000008,
			CtrlDown	= 0x00000010,
			CtrlOn	= 0x00000020, 
			AltDown	= 0x00000040,
			AltOn	= 0x00000080,
			YellowDown = 0x00000400,
			YellowOn	= 0x00000800,
			CapsDown	= 0x00001000,
			CapsOn	= 0x00002000,
			/// <summary>
			/// All bits set signals a read failure rather than a combination of states.
			/// </summary>
			StateError = 0xFFFFFFFF
		}
        

        
		/// <summary>
		///  Identifies the Boot Type for the device
		/// </summary>
		public enum BootType: int
		{
			/// <summary>
			///  Error.
			/// </summary>
			Error = -1,
			/// <summary>
			///  Cold Boot.
			/// </summary>
			Cold = 0,
			/// <summary>
			///  Warm Boot.
			/// </summary>
			Warm = 1,
			/// <summary>
			///  Clean Boot.
			/// </summary>
			Clean = 2
		}
		/// <summary>
		/// Identifies the display backlight state
		/// </summary>
		public enum DisplayBacklight: int
		{
			/// <summary>
			///  display backlight enabled
			/// </summary>
			Enable = 1,
			/// <summary>
			///  display backlight disabled
			/// </summary>
			Disable = 0,
			Error = -1
		}
		/// <summary>
		/// Identifies the Display Brightness
		/// </summary>
		public enum DisplayBrightness: int
		{
			/// <summary>
			///  low
			/// </summary>
			Low = 5,
			/// <summary>
			///  medium
			/// </summary>
			Medium = 10,
			/// <summary>
			///  high
			/// </summary>
			High = 15,
			/// <summary>
			///  Full
			/// </summary>
			Full = 20,
			Error = -1
		}
		/// <summary>
		/// Identifies the type of OS.
		/// </summary>
		[Obsolete("Use OSType enum")]
		public enum OperatingSystem : int
		{
			/// <summary>
			/// For error detection.
			/// </summary>
			Error = -1,
            /// <summary>
            /// Windows CE
            /// </summary>
            WinCE = 0,
			/// <summary>
			/// Windows Mobile
			/// </summary>
			WinMobile = 1
		}
        /// <summary>
        /// Represents the OS running on the device.
        /// </summary>
        public enum OSType : int
        {
            /// <summary>
            /// For error detection.
            /// </summary>
            Error = -1,
            /// <summary>
            /// Windows CE
            /// </summary>
            WinCE = 0,
            /// <summary>
            /// Windows Mobile
            /// </summary>
            WinMobile = 1
        }

		/// <summary>
		/// Identifies the languages the device can support.
		/// </summary>
		public enum Language: int
		{
			None = 0x00,
			WesternEuropean = 0x01,
			SimpChinese = 0x02,
			TradChinese = 0x03,
			Japanese = 0x04,
			Korean = 0x05,
			Thai = 0x06,
			Indic = 0x07,
			RestOfWorld = 0x08,
			Arabic = 0x09,
			International = 0x10,
			English_T = 0x20,
			SimplifiedChinese_T = 0x21,
			TraditionalChinese_T = 0x22,
			French_T = 0x23,
			German_T = 0x24,
			Italian_T = 0x25,
			Spanish_T = 0x26,
			Korean_T = 0x27,
			Japanese_T = 0x28,
			International_T = 0x30
		}
		/// <summary>
		///  Identifies the available LEDs.
		/// </summary>
		public enum LEDs: int
		{
       		/// <summary>
       		///  Good Read LED (Green; for example, 'DL')
       		/// </summary>
       		GoodRead = 0,
       		/// <summary>
       		///  Green LED spot (Datawedge; for example, 'Dot')
       		/// </summary>
       		GreenSpot = 1
		}
		/// <summary>
		/// Identifies the available trigger inputs
		/// </summary>
		[FlagsAttribute()]
		public enum TriggerId: int
		{
			/// <summary>
			/// Scan button
			/// </summary>
			Scan = 0x00010000,
			/// <summary>
			/// Pistol grip trigger
			/// </summary>
			Pistol = 0x00020000,
			/// <summary>
			/// Trigger on left side of the device
			/// </summary>
			LeftSide = 0x00040000,
			/// <summary>
			/// Trigger on right side of the device
			/// </summary>
			RightSide = 0x00080000
		}
		/// <summary>
		/// Identifies the possible input types of a trigger
		/// </summary>
		[FlagsAttribute()]
		public enum TriggerInputType: int
		{
			/// <summary>
			/// No trigger
			/// </summary>
			None = 0x00000000,
			/// <summary>
			/// Barcode reader
			/// </summary>
			Barcode = 0x00001000,
			/// <summary>
			/// Barcode and Camera shutter
			/// </summary>
			BarcodeOrCameraShutter = 0x00020000,
			/// <summary>
			/// Camera shutter
			/// </summary>
			CameraShutter = 0x00008000,
			/// <summary>
			/// Magnetic stripe reader
			/// </summary>
			Msr = 0x00002000,
			/// <summary>
			/// Keyboard key Fn(f0)
			/// </summary>
			Keyboard = 0x00010000
		}
		/// <summary>
		/// Identifies the available versions
		/// </summary>
		public enum VersionIndex: uint
		{
			/// <summary>
			/// Slot index passed to the version query. Slot 0 is what GetFirmwareVersion reads.
			/// </summary>
			Firmware	= 0
		}

		public struct DLCustomKey
		{
			public Device.DLKeys Key;
			public Device.DLKeys Output;
			public DLCustomKey(Device.DLKeys Key, Device.DLKeys Output)
			{
				this.Output = Output;
				this.Key = Key;
			}
			/// <summary>
			/// This hides ValueType.ToString rather than overriding it, so calls made through
			/// object or an interface still use the default text.
			/// </summary>
			public string ToString()
			{
				return this.Key.ToString() + "," + this.Output.ToString();
			}
		}

		/// <summary>
		/// Identifies the battery power off threshold.
		/// </summary>
		public struct BatteryThreshold
		{
			public ushort Low;
			public ushort Critical;
		}
		/// <summary>
		/// Well-known tones.
		/// </summary>
		public enum BeepTone: int
		{
			/// <summary>
			///  2,400 hertz
			/// </summary>
			F2400Hz = 0,
			/// <summary>
			///  2,600 hertz
			/// </summary>
			F2600Hz = 1,
			/// <summary>
			///  2,800 hertz
			/// </summary>
			F2800Hz = 2,
			/// <summary>
			///  3,000 hertz
			/// </summary>
			F3000Hz = 3,
			/// <summary>
			///  3,200 hertz
			/// </summary>
			F3200Hz = 4,
			/// <summary>
			///  3,400 hertz
			/// </summary>
			F3400Hz = 5,
			/// <summary>
			///  3,600 hertz
			/// </summary>
			F3600Hz = 6,
			/// <summary>
			///  3,840 hertz
			/// </summary>
			F3840Hz = 7
		}
		/// <summary>
		/// Well-known tones duration.
		/// </summary>
		public enum BeepTime: int
		{
			/// <summary>
			///  70 milliseconds
			/// </summary>
			T70ms = 0,
			/// <summary>
			///  130 milliseconds
			/// </summary>
			T130ms = 1,
			/// <summary>
			///  180 milliseconds
			/// </summary>
			T180ms = 2,
			/// <summary>
			///  360 milliseconds
			/// </summary>
			T360ms = 3
		}

		/// <summary>
		/// BT pairing direction
		/// </summary>
		public enum BTDirect: int
		{
            /// <summary>
            /// Incoming direction.
            /// </summary>
            INCOMING = 0,
            /// <summary>
            /// Outgoing direction.
            /// </summary>
            OUTGOING = 1
		}
	}
	#endregion
}
