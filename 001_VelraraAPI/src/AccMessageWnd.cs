using System;
using System.Windows.Forms;

namespace Velrara.API
{
	/// <summary>
	/// The hidden message window that the accelerometer driver posts 0x0400 to for each sample; it
	/// hands each one to its AccStream.
	/// </summary>
	internal sealed class AccMessageWnd : Control
	{
		private const int WM_SAMPLE = 0x0400;
		private readonly Device.AccStream owner;

		public AccMessageWnd(Device.AccStream owner)
		{
			this.owner = owner;
			CreateHandle();
		}

		public IntPtr Hwnd
		{
			get { return Handle; }
		}

		protected override void WndProc(ref Message m)
		{
			if (m.Msg == WM_SAMPLE)
			{
				owner.OnSampleEvent();
				return;
			}
			base.WndProc(ref m);
		}

		/// <summary>Delivers a message posted to the window with that handle.</summary>
		internal static void Deliver(IntPtr hwnd, int msg)
		{
			AccMessageWnd window = FromHandle(hwnd) as AccMessageWnd;
			if (window != null)
			{
				Message m = Message.Create(hwnd, msg, IntPtr.Zero, IntPtr.Zero);
				window.WndProc(ref m);
			}
		}
	}
}
