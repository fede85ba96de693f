namespace Velrara.Device
{
	/// <summary>
	/// The device calls of the handheld program (015), handed to Velrara.API.Device.
	/// </summary>
	public class Device
	{
		/// <summary>The model name printed on the device.</summary>
		public void GetName(ref string name)
		{
			name = Velrara.API.Device.GetModelName();
		}

		/// <summary>The serial number; false when the device cannot read it.</summary>
		public bool GetSerialNumber(ref string serialNumber)
		{
			serialNumber = Velrara.API.Device.GetSerialNumber();
			return serialNumber != string.Empty;
		}

		/// <summary>Restarts the terminal: a warm boot, or a cold one when cold is true.</summary>
		public bool ResetTerm(bool cold)
		{
			return Velrara.API.Device.Reset(cold ? Velrara.API.Device.BootType.Cold : Velrara.API.Device.BootType.Warm);
		}
	}
}
