/*
 * Wraps the terminal's native device library in static methods that the rest of the API calls
 * instead of the raw imports. Most public wrappers forward to a matching declaration in the nested
 * Native class and turn a DllNotFoundException into a fixed failure value, so callers test return
 * values rather than catch exceptions. InternalBtGetPairingInfo works on top of one of these
 * wrappers: it allocates a zeroed unmanaged buffer, lets the native pairing call fill it, and
 * parses the fixed-size records into a Device.BTPair. The static constructor runs before any
 * member is first used and tries to give the native side a delegate that routes posted messages to
 * AccMessageWnd.Deliver.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace Velrara.API
{
	/// <summary>
	/// P/Invoke layer over the terminal's native device library. Each call reports a missing
	/// library as Device.DLError (-1), false, 0xFFFFFFFF or IntPtr.Zero instead of throwing.
	/// </summary>
	internal static class DeviceWrapApi
	{
		/// <summary>
		/// Every DllImport in Native uses this name, so one library supplies all the entry points,
		/// including the message poster setter.
		/// </summary>
		private const string Library = "VelraraDevice";

		/// <summary>
		/// Runs the import inside a closure and returns missing only when the library cannot be
		/// loaded. Other failures, such as an EntryPointNotFoundException from a library that lacks
		/// one export, reach the caller unchanged. The closure captures the wrapper's arguments,
		/// which is why the wrappers with ref parameters further down cannot use it.
		/// </summary>
		private static T Guard<T>(Func<T> call, T missing)
		{
			try
			{
				return call();
			}
			catch (DllNotFoundException)
			{
				return missing;
			}
		}

		/// <summary>
		/// The one-line wrappers follow a fixed pattern: int results fall back to Device.DLError
		/// and bool results to false, so for bool calls a missing library looks the same as a
		/// native call that reported failure.
		/// </summary>
		public static int Unmanaged_KeybdGetType() { return Guard(() => Native.Unmanaged_KeybdGetType(), Device.DLError); }
		public static int Unmanaged_KeybdGetMultitapDelay() { return Guard(() => Native.Unmanaged_KeybdGetMultitapDelay(), Device.DLError); }
		public static bool Unmanaged_KeybdSetMultitapDelay(int delay) { return Guard(() => Native.Unmanaged_KeybdSetMultitapDelay(delay), false); }
		public static int Unmanaged_KeybdLoadKeymap(StringBuilder path) { return Guard(() => Native.Unmanaged_KeybdLoadKeymap(path), Device.DLError); }
		/// <summary>
		/// size is passed through unchecked, and the marshaller gives native code a buffer sized by
		/// the StringBuilder's capacity, so the caller must keep that capacity at least size.
		/// </summary>
		public static bool Unmanaged_KeybdGetKeymapID(StringBuilder id, int size) { return Guard(() => Native.Unmanaged_KeybdGetKeymapID(id, size), false); }
		/// <summary>
		/// The input state is a uint, so the fallback is all bits set, 0xFFFFFFFF, rather than
		/// DLError; a caller cannot tell it apart from a native result with every bit set.
		/// </summary>
		public static uint Unmanaged_KeybdGetKeyInputState() { return Guard(() => Native.Unmanaged_KeybdGetKeyInputState(), 0xFFFFFFFF); }
		public static bool Unmanaged_KeybdSetKeyInputState(uint state) { return Guard(() => Native.Unmanaged_KeybdSetKeyInputState(state), false); }
		public static bool Unmanaged_KeybdCustomClearList() { return Guard(() => Native.Unmanaged_KeybdCustomClearList(), false); }
		/// <summary>
		/// The list pointer and count go straight through; this layer neither allocates nor frees
		/// the block, so the caller owns it and must size it for count entries.
		/// </summary>
		public static bool Unmanaged_KeybdCustomSetList(IntPtr list, uint count) { return Guard(() => Native.Unmanaged_KeybdCustomSetList(list, count), false); }
		public static int Unmanaged_KeybdCustomGetListLength() { return Guard(() => Native.Unmanaged_KeybdCustomGetListLength(), Device.DLError); }
		public static int Unmanaged_KeybdCustomGetList(IntPtr list, uint count) { return Guard(() => Native.Unmanaged_KeybdCustomGetList(list, count), Device.DLError); }
		public static bool Unmanaged_KeybdCustomSetEntry(ushort key, ushort output) { return Guard(() => Native.Unmanaged_KeybdCustomSetEntry(key, output), false); }
		public static bool Unmanaged_KeybdCustomSetEnableState(bool enable) { return Guard(() => Native.Unmanaged_KeybdCustomSetEnableState(enable), false); }
		public static bool Unmanaged_KeybdCustomGetEnableState() { return Guard(() => Native.Unmanaged_KeybdCustomGetEnableState(), false); }
		public static int Unmanaged_DeviceGetBootType() { return Guard(() => Native.Unmanaged_DeviceGetBootType(), Device.DLError); }
		public static int Unmanaged_DeviceGetVersionCount() { return Guard(() => Native.Unmanaged_DeviceGetVersionCount(), Device.DLError); }
		public static bool Unmanaged_DeviceGetVersionInfo(uint index, StringBuilder label, int labelLen, StringBuilder version, int versionLen) { return Guard(() => Native.Unmanaged_DeviceGetVersionInfo(index, label, labelLen, version, versionLen), false); }
		public static bool Unmanaged_DeviceGetFlashFileRoot(StringBuilder root, int size) { return Guard(() => Native.Unmanaged_DeviceGetFlashFileRoot(root, size), false); }
		public static bool Unmanaged_DeviceSetTouchScreenEnable(bool enable) { return Guard(() => Native.Unmanaged_DeviceSetTouchScreenEnable(enable), false); }
		public static bool Unmanaged_DeviceGetTouchScreenEnable(IntPtr enabled) { return Guard(() => Native.Unmanaged_DeviceGetTouchScreenEnable(enabled), false); }
		public static int Unmanaged_DeviceGetModel() { return Guard(() => Native.Unmanaged_DeviceGetModel(), Device.DLError); }
		public static int Unmanaged_DeviceGetModelName(StringBuilder name, int size) { return Guard(() => Native.Unmanaged_DeviceGetModelName(name, size), Device.DLError); }
		public static bool Unmanaged_DeviceGetSerialNumber(StringBuilder serialNumber, int size) { return Guard(() => Native.Unmanaged_DeviceGetSerialNumber(serialNumber, size), false); }
		/// <summary>
		/// Like the other IntPtr-taking calls here, the data moves through caller-supplied
		/// unmanaged memory that this layer does not allocate, read or free.
		/// </summary>
		public static bool Unmanaged_DeviceGetBatteryInfo(IntPtr record) { return Guard(() => Native.Unmanaged_DeviceGetBatteryInfo(record), false); }
		/// <summary>
		/// The fallback is DLError (-1), so a caller must check for it before treating the result
		/// as a battery level.
		/// </summary>
		public static int Unmanaged_DeviceGetBatteryLevel() { return Guard(() => Native.Unmanaged_DeviceGetBatteryLevel(), Device.DLError); }
		public static bool Unmanaged_DeviceGetExtPowerStatus() { return Guard(() => Native.Unmanaged_DeviceGetExtPowerStatus(), false); }
		public static int Unmanaged_DeviceGetBatterySuspendTimeout() { return Guard(() => Native.Unmanaged_DeviceGetBatterySuspendTimeout(), Device.DLError); }
		public static bool Unmanaged_DeviceSetBatterySuspendTimeout(uint timeout) { return Guard(() => Native.Unmanaged_DeviceSetBatterySuspendTimeout(timeout), false); }
		public static int Unmanaged_DeviceGetACSuspendTimeout() { return Guard(() => Native.Unmanaged_DeviceGetACSuspendTimeout(), Device.DLError); }
		public static bool Unmanaged_DeviceSetACSuspendTimeout(uint timeout) { return Guard(() => Native.Unmanaged_DeviceSetACSuspendTimeout(timeout), false); }
		public static bool Unmanaged_DeviceEnableModem(bool enable) { return Guard(() => Native.Unmanaged_DeviceEnableModem(enable), false); }
		/// <summary>
		/// The enums are marshalled by their underlying integer values, so their numeric values
		/// must match the ones the native library expects.
		/// </summary>
		public static bool Unmanaged_DevicePlayBeep(Device.BeepTone tone, Device.BeepTime time, bool async) { return Guard(() => Native.Unmanaged_DevicePlayBeep(tone, time, async), false); }
		public static bool Unmanaged_DeviceEnableLED(Device.LEDs led, bool enable) { return Guard(() => Native.Unmanaged_DeviceEnableLED(led, enable), false); }
		public static bool Unmanaged_DeviceBlinkLED(Device.LEDs led, int count, uint onTime, uint offTime) { return Guard(() => Native.Unmanaged_DeviceBlinkLED(led, count, onTime, offTime), false); }
		public static bool Unmanaged_DeviceSetBatteryThreshold(IntPtr threshold) { return Guard(() => Native.Unmanaged_DeviceSetBatteryThreshold(threshold), false); }
		public static bool Unmanaged_DeviceGetBatteryThreshold(IntPtr threshold) { return Guard(() => Native.Unmanaged_DeviceGetBatteryThreshold(threshold), false); }
		public static bool Unmanaged_DeviceGetHardwareInfo(IntPtr hardware) { return Guard(() => Native.Unmanaged_DeviceGetHardwareInfo(hardware), false); }
		public static int Unmanaged_DeviceGetMetric(int metricId) { return Guard(() => Native.Unmanaged_DeviceGetMetric(metricId), Device.DLError); }
		public static int Unmanaged_DeviceGetTriggerType(int trigger) { return Guard(() => Native.Unmanaged_DeviceGetTriggerType(trigger), Device.DLError); }
		public static bool Unmanaged_DeviceSetTriggerType(int trigger, int inputType) { return Guard(() => Native.Unmanaged_DeviceSetTriggerType(trigger, inputType), false); }
		/// <summary>
		/// The backlight calls all return int, so a missing library yields DLError even for the set
		/// and enable calls.
		/// </summary>
		public static int Unmanaged_DisplayGetBkltBrightness() { return Guard(() => Native.Unmanaged_DisplayGetBkltBrightness(), Device.DLError); }
		public static int Unmanaged_DisplaySetBkltBrightness(int level) { return Guard(() => Native.Unmanaged_DisplaySetBkltBrightness(level), Device.DLError); }
		public static int Unmanaged_DisplayGetBkltState() { return Guard(() => Native.Unmanaged_DisplayGetBkltState(), Device.DLError); }
		public static int Unmanaged_DisplayBkltEnable(int enable) { return Guard(() => Native.Unmanaged_DisplayBkltEnable(enable), Device.DLError); }
		public static int Unmanaged_DeviceGetOSType() { return Guard(() => Native.Unmanaged_DeviceGetOSType(), Device.DLError); }
		public static int Unmanaged_DeviceGetLanguage() { return Guard(() => Native.Unmanaged_DeviceGetLanguage(), Device.DLError); }
		/// <summary>
		/// bootType goes across as a plain int with no range check here.
		/// </summary>
		public static bool Unmanaged_DeviceReset(int bootType) { return Guard(() => Native.Unmanaged_DeviceReset(bootType), false); }
		public static bool Unmanaged_DeviceGetIsInCradle() { return Guard(() => Native.Unmanaged_DeviceGetIsInCradle(), false); }
		/// <summary>
		/// The phone, GPS and Wi-Fi power setters and getters share the bool fallback, so with the
		/// library missing every radio reads as powered off.
		/// </summary>
		public static bool Unmanaged_PhoneSetPowerState(bool on) { return Guard(() => Native.Unmanaged_PhoneSetPowerState(on), false); }
		public static bool Unmanaged_PhoneGetPowerStatus() { return Guard(() => Native.Unmanaged_PhoneGetPowerStatus(), false); }
		public static bool Unmanaged_GPSSetPowerState(bool on) { return Guard(() => Native.Unmanaged_GPSSetPowerState(on), false); }
		public static bool Unmanaged_GPSGetPowerStatus() { return Guard(() => Native.Unmanaged_GPSGetPowerStatus(), false); }
		public static bool Unmanaged_WiFiSetPowerState(bool on) { return Guard(() => Native.Unmanaged_WiFiSetPowerState(on), false); }
		public static bool Unmanaged_WiFiGetPowerStatus() { return Guard(() => Native.Unmanaged_WiFiGetPowerStatus(), false); }
		public static bool Unmanaged_WiFiGetMacAddress(IntPtr mac) { return Guard(() => Native.Unmanaged_WiFiGetMacAddress(mac), false); }
		public static bool Unmanaged_WiFiGetRssi(IntPtr rssi) { return Guard(() => Native.Unmanaged_WiFiGetRssi(rssi), false); }
		public static bool Unmanaged_WiFiGetSignalQuality(IntPtr quality) { return Guard(() => Native.Unmanaged_WiFiGetSignalQuality(quality), false); }
		/// <summary>
		/// BtInitialize, BtEnable and BtTerminate are separate imports; this layer keeps no state
		/// between them, so any call order the native side needs is the caller's to keep.
		/// </summary>
		public static bool Unmanaged_BtInitialize() { return Guard(() => Native.Unmanaged_BtInitialize(), false); }
		public static bool Unmanaged_BtTerminate() { return Guard(() => Native.Unmanaged_BtTerminate(), false); }
		public static bool Unmanaged_BtEnable(bool on) { return Guard(() => Native.Unmanaged_BtEnable(on), false); }
		public static int Unmanaged_BtGetPairingCount() { return Guard(() => Native.Unmanaged_BtGetPairingCount(), Device.DLError); }
		public static bool Unmanaged_BtGetPairingInfo(IntPtr buffer, int count) { return Guard(() => Native.Unmanaged_BtGetPairingInfo(buffer, count), false); }
		public static bool Unmanaged_BtDiscoverSerialDevices(IntPtr buffer) { return Guard(() => Native.Unmanaged_BtDiscoverSerialDevices(buffer), false); }
		/// <summary>
		/// addrStr is a char array marshalled as UTF-16 under CharSet.Unicode; no terminator is
		/// added here, so the caller's array must carry any the native side expects.
		/// </summary>
		public static bool Unmanaged_BtCreateSerialPairing(char[] addrStr, int portIndex) { return Guard(() => Native.Unmanaged_BtCreateSerialPairing(addrStr, portIndex), false); }
		public static bool Unmanaged_BtClearSerialPairing(char[] addrStr) { return Guard(() => Native.Unmanaged_BtClearSerialPairing(addrStr), false); }
		public static bool Unmanaged_BtClearAllPairings() { return Guard(() => Native.Unmanaged_BtClearAllPairings(), false); }
		/// <summary>
		/// hwnd and msg tell the native side where to post sample notifications; AccMessageWnd's
		/// Hwnd and its WM_SAMPLE value form such a pair.
		/// </summary>
		public static bool Unmanaged_AccelerometerStartMsg(IntPtr handle, uint interval, IntPtr hwnd, int msg) { return Guard(() => Native.Unmanaged_AccelerometerStartMsg(handle, interval, hwnd, msg), false); }
		public static bool Unmanaged_AccelerometerStop(IntPtr handle) { return Guard(() => Native.Unmanaged_AccelerometerStop(handle), false); }
		public static bool Unmanaged_AccelerometerClose(IntPtr handle) { return Guard(() => Native.Unmanaged_AccelerometerClose(handle), false); }

		/// <summary>
		/// Written with an explicit try because C# lambdas cannot capture ref parameters, so Guard
		/// cannot be used here or in the next two wrappers. On a missing library, output keeps the
		/// value the caller passed in.
		/// </summary>
		public static bool Unmanaged_KeybdCustomGetEntry(ushort key, ref ushort output)
		{
			try { return Native.Unmanaged_KeybdCustomGetEntry(key, ref output); }
			catch (DllNotFoundException) { return false; }
		}

		/// <summary>
		/// status keeps its incoming value when the library is missing, so callers should check the
		/// bool before reading it.
		/// </summary>
		public static bool Unmanaged_BtStatus(ref int status)
		{
			try { return Native.Unmanaged_BtStatus(ref status); }
			catch (DllNotFoundException) { return false; }
		}

		/// <summary>
		/// AccData is marshalled by reference as a struct, so its managed field layout must match
		/// the native one.
		/// </summary>
		public static bool Unmanaged_AccelerometerRead(IntPtr handle, ref Device.AccData data)
		{
			try { return Native.Unmanaged_AccelerometerRead(handle, ref data); }
			catch (DllNotFoundException) { return false; }
		}

		/// <summary>
		/// A firmware without the accelerometer entry points raises MissingMethodException, which
		/// AccStream turns into its own error.
		/// </summary>
		public static IntPtr Unmanaged_AccelerometerOpen(string deviceName)
		{
			// Only a missing library yields IntPtr.Zero; a missing export is rethrown with the
			// original message, so callers can tell it apart from a load failure. deviceName goes
			// out as a UTF-16 string.
			try { return Native.Unmanaged_AccelerometerOpen(deviceName); }
			catch (DllNotFoundException) { return IntPtr.Zero; }
			catch (EntryPointNotFoundException e) { throw new MissingMethodException(e.Message); }
		}

		/// <summary>
		/// Reads the current pairings: an 8-byte header with the count, then up to 15 records of
		/// a device record (name, address, address string, class) followed by authentication,
		/// encryption, port name, port index and direction.
		/// </summary>
		public static Device.BTPair InternalBtGetPairingInfo(int pairCount)
		{
			// Fixed layout: each record is 584 bytes and the buffer holds 15 of them, so cb = 8 +
			// 584 * 15 = 8768 bytes whatever pairCount is.
			const int record = 584, cb = 8 + record * 15;
			// Every array has 15 slots whatever the real count; slots past the count stay null, 0
			// or false.
			ulong[] addr = new ulong[15];
			uint[] cod = new uint[15];
			string[] addrStr = new string[15], name = new string[15], port = new string[15];
			bool[] auth = new bool[15], encrypt = new bool[15];
			int[] portIndex = new int[15];
			Device.BTDirect[] direction = new Device.BTDirect[15];
			// The block comes back zero-filled, so any bytes the native call does not write read
			// as zero rather than leftover memory.
			IntPtr buffer = WinCEApi.AllocHLocal(cb);
			try
			{
				// A failed allocation or native call yields an empty BTPair instead of an
				// exception; the finally block still runs, and FreeHLocal ignores IntPtr.Zero.
				if (buffer == IntPtr.Zero || !Unmanaged_BtGetPairingInfo(buffer, pairCount))
					return new Device.BTPair();
				// Copies the whole block into managed memory once, so the parsing below uses
				// BitConverter on a byte array rather than repeated Marshal reads.
				byte[] data = new byte[cb];
				Marshal.Copy(buffer, data, 0, cb);
				// The count sits in the first 4 bytes of the 8-byte header and is clamped to 15 so
				// parsing cannot run past the buffer; a zero or negative count skips the loop and
				// returns all-default arrays.
				int count = Math.Min(15, BitConverter.ToInt32(data, 0));
				for (int i = 0; i < count; i++)
				{
					// Record i starts right after the header; for example, record 2 starts at 8 +
					// 2 * 584 = 1176.
					int at = 8 + i * record;
					// The name takes the first 512 bytes of the record; trailing '\0' padding is
					// trimmed so unused space in the fixed field does not end up in the string.
					name[i] = Device.GetString(data, at, 512).TrimEnd('\0');
					// The 8-byte address follows at offset 512, then a 28-byte address string at
					// 520 and a 4-byte class value at 548.
					addr[i] = BitConverter.ToUInt64(data, at + 512);
					addrStr[i] = Device.GetString(data, at + 520, 28).TrimEnd('\0');
					cod[i] = BitConverter.ToUInt32(data, at + 548);
					// Authentication and encryption are 4-byte integers, and any non-zero value
					// means true.
					auth[i] = BitConverter.ToInt32(data, at + 552) != 0;
					encrypt[i] = BitConverter.ToInt32(data, at + 556) != 0;
					// The port name takes 16 bytes at 560, followed by the port index at 576 and
					// the direction at 580, ending at 584, the record size.
					port[i] = Device.GetString(data, at + 560, 16).TrimEnd('\0');
					portIndex[i] = BitConverter.ToInt32(data, at + 576);
					// The enum cast does not check the value, so a number that matches no BTDirect
					// member is kept as it is.
					direction[i] = (Device.BTDirect)BitConverter.ToInt32(data, at + 580);
				}
				// The arrays are passed to BTPair in this order; swapping two arrays of the same
				// type, such as addrStr and name, would still compile.
				return new Device.BTPair(addr, cod, addrStr, name, auth, encrypt, port, portIndex, direction);
			}
			finally
			{
				// Frees the block on every path, including the early return and any exception
				// thrown while parsing.
				WinCEApi.FreeHLocal(buffer);
			}
		}

		/// <summary>
		/// Matches the native callback signature; an instance of this delegate is marshalled as a
		/// function pointer.
		/// </summary>
		internal delegate void MessagePoster(IntPtr hwnd, int msg);

		/// <summary>
		/// Held in a static field so the delegate stays reachable while the class is loaded,
		/// because the marshaller does not keep a delegate alive after the call that passed it and
		/// native code may invoke it later. Static field initializers run before the static
		/// constructor body, so this is set before it is handed over.
		/// </summary>
		private static readonly MessagePoster poster = AccMessageWnd.Deliver;

		/// <summary>
		/// The device stand-in has no window system queue of its own, so it posts the
		/// accelerometer's messages through this; the terminal's own library has no such entry.
		/// </summary>
		static DeviceWrapApi()
		{
			// A missing library and a library without this export are both ignored, so loading the
			// class does not fail on their account; in either case no poster is registered.
			try { Native.DeviceStandIn_SetPoster(poster); }
			catch (DllNotFoundException) { }
			catch (EntryPointNotFoundException) { }
		}

		/// <summary>
		/// Holds the raw imports; because this class is private, they can be reached only through
		/// the wrappers above.
		/// </summary>
		private static class Native
		{
			/// <summary>
			/// CharSet.Unicode makes string and StringBuilder arguments marshal as UTF-16; bool
			/// arguments and returns marshal as 4-byte Win32 BOOL values by default.
			/// </summary>
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_KeybdGetType();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_KeybdGetMultitapDelay();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_KeybdSetMultitapDelay(int delay);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_KeybdLoadKeymap(StringBuilder path);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_KeybdGetKeymapID(StringBuilder id, int size);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern uint Unmanaged_KeybdGetKeyInputState();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_KeybdSetKeyInputState(uint state);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_KeybdCustomClearList();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_KeybdCustomSetList(IntPtr list, uint count);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_KeybdCustomGetListLength();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_KeybdCustomGetList(IntPtr list, uint count);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_KeybdCustomSetEntry(ushort key, ushort output);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_KeybdCustomSetEnableState(bool enable);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_KeybdCustomGetEnableState();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_DeviceGetBootType();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_DeviceGetVersionCount();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DeviceGetVersionInfo(uint index, StringBuilder label, int labelLen, StringBuilder version, int versionLen);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DeviceGetFlashFileRoot(StringBuilder root, int size);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DeviceSetTouchScreenEnable(bool enable);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DeviceGetTouchScreenEnable(IntPtr enabled);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_DeviceGetModel();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_DeviceGetModelName(StringBuilder name, int size);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DeviceGetSerialNumber(StringBuilder serialNumber, int size);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DeviceGetBatteryInfo(IntPtr record);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_DeviceGetBatteryLevel();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DeviceGetExtPowerStatus();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_DeviceGetBatterySuspendTimeout();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DeviceSetBatterySuspendTimeout(uint timeout);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_DeviceGetACSuspendTimeout();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DeviceSetACSuspendTimeout(uint timeout);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DeviceEnableModem(bool enable);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DevicePlayBeep(Device.BeepTone tone, Device.BeepTime time, bool async);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DeviceEnableLED(Device.LEDs led, bool enable);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DeviceBlinkLED(Device.LEDs led, int count, uint onTime, uint offTime);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DeviceSetBatteryThreshold(IntPtr threshold);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DeviceGetBatteryThreshold(IntPtr threshold);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DeviceGetHardwareInfo(IntPtr hardware);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_DeviceGetMetric(int metricId);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_DeviceGetTriggerType(int trigger);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DeviceSetTriggerType(int trigger, int inputType);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_DisplayGetBkltBrightness();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_DisplaySetBkltBrightness(int level);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_DisplayGetBkltState();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_DisplayBkltEnable(int enable);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_DeviceGetOSType();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_DeviceGetLanguage();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DeviceReset(int bootType);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_DeviceGetIsInCradle();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_PhoneSetPowerState(bool on);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_PhoneGetPowerStatus();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_GPSSetPowerState(bool on);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_GPSGetPowerStatus();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_WiFiSetPowerState(bool on);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_WiFiGetPowerStatus();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_WiFiGetMacAddress(IntPtr mac);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_WiFiGetRssi(IntPtr rssi);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_WiFiGetSignalQuality(IntPtr quality);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_BtInitialize();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_BtTerminate();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_BtEnable(bool on);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern int Unmanaged_BtGetPairingCount();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_BtGetPairingInfo(IntPtr buffer, int count);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_BtDiscoverSerialDevices(IntPtr buffer);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_BtCreateSerialPairing(char[] addrStr, int portIndex);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_BtClearSerialPairing(char[] addrStr);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_BtClearAllPairings();
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_AccelerometerStartMsg(IntPtr handle, uint interval, IntPtr hwnd, int msg);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_AccelerometerStop(IntPtr handle);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_AccelerometerClose(IntPtr handle);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_KeybdCustomGetEntry(ushort key, ref ushort output);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_BtStatus(ref int status);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern bool Unmanaged_AccelerometerRead(IntPtr handle, ref Device.AccData data);
			[DllImport(Library, CharSet = CharSet.Unicode)]
			internal static extern IntPtr Unmanaged_AccelerometerOpen(string deviceName);
			/// <summary>
			/// No CharSet here: the only argument is a delegate, which goes across as a function
			/// pointer.
			/// </summary>
			[DllImport(Library)]
			internal static extern void DeviceStandIn_SetPoster(MessagePoster poster);
		}
	}
}
