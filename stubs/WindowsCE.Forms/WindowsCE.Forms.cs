// Stand-in for Microsoft.WindowsCE.Forms (.NET Compact Framework): the soft input panel (there is
// no on-screen keyboard here: Enabled is kept and reported), and the message-only window, a
// hidden window whose messages reach WndProc.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Microsoft.WindowsCE.Forms
{
    public class InputPanel : Component
    {
        /// <summary>
        /// In this stub, setting Enabled only stores the value, while on a device it shows or hides
        /// the soft input panel.
        /// </summary>
        public bool Enabled { get; set; }
    }

    public struct Message
    {
        public IntPtr HWnd;
        public int Msg;
        public IntPtr WParam;
        public IntPtr LParam;
        public IntPtr Result;

        public static Message Create(IntPtr hWnd, int msg, IntPtr wparam, IntPtr lparam) =>
            new Message { HWnd = hWnd, Msg = msg, WParam = wparam, LParam = lparam };
    }

    public class MessageWindow : IDisposable
    {
        private readonly Receiver receiver;

        public MessageWindow()
        {
            receiver = new Receiver(this);
            receiver.CreateControl();
        }

        public IntPtr Hwnd => receiver.Handle;

        protected virtual void WndProc(ref Message m)
        {
        }

        public void Dispose()
        {
            receiver.Dispose();
        }

        private class Receiver : Control
        {
            private readonly MessageWindow owner;

            public Receiver(MessageWindow owner)
            {
                this.owner = owner;
                Visible = false;
            }

            protected override void WndProc(ref System.Windows.Forms.Message m)
            {
                var message = Message.Create(m.HWnd, m.Msg, m.WParam, m.LParam);
                owner.WndProc(ref message);
                m.Result = message.Result;
                base.WndProc(ref m);
            }
        }
    }
}
