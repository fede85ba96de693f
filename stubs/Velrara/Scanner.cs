// Stand-in for the handheld's barcode scanner SDKs: the datacapture component (Laser, which raises
// GoodReadEvent) and the decode API (DecodeHandle / DecodeEvent, which posts reads to a window).
// There is no scanner here: a read is handed in by Scan (a test's call), and reaches every
// enabled Laser and every listening DecodeEvent. Typing a code and Enter works in the forms anyway.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace velrara.datacapture
{
    /// <summary>The scanner as a read sees it: the text of the barcode read.</summary>
    public class ScannerEngine
    {
        public string BarcodeDataAsText { get; internal set; }
    }

    public delegate void GoodReadEventHandler(ScannerEngine sender);

    /// <summary>The laser scanner component of a form.</summary>
    public class Laser : Component
    {
        private static readonly List<Laser> live = new List<Laser>();
        private readonly ScannerEngine engine = new ScannerEngine();

        public Laser()
        {
            lock (live) live.Add(this);
        }

        public bool ApplyDesignTimeConfiguration { get; set; }
        public bool ScannerEnabled { get; set; }
        public int ScanTimeout { get; set; }

        public event GoodReadEventHandler GoodReadEvent;

        protected override void Dispose(bool disposing)
        {
            lock (live) live.Remove(this);
            base.Dispose(disposing);
        }

        /// <summary>A barcode read: every enabled scanner raises GoodReadEvent with it. Returns
        /// how many took it.</summary>
        public static int Scan(string barcode)
        {
            Laser[] enabled;
            // The scanner of a screen that has been closed and disposed takes no more reads.
            lock (live) enabled = live.Where(l => l.ScannerEnabled && !(l.GoodReadEvent?.Target is Control c && c.IsDisposed)).ToArray();
            foreach (Laser laser in enabled)
            {
                laser.engine.BarcodeDataAsText = barcode;
                laser.GoodReadEvent?.Invoke(laser.engine);
            }
            return enabled.Length;
        }
    }
}

namespace Velrara.API
{
    [Flags]
    public enum DecodeDeviceCap
    {
        Exists = 1,
        Barcode = 2
    }

    [Flags]
    public enum DecodeRequest
    {
        StartPendingRead = 2,
        PostRecurring = 4
    }

    public enum CodeId
    {
        None = 0,
        Code128 = 1,
        Ean13 = 2
    }

    public class DecodeException : Exception
    {
        public DecodeException(string message) : base(message)
        {
        }
    }

    /// <summary>The decoder: holds the reads delivered to its listeners until they are read.</summary>
    public class DecodeHandle : IDisposable
    {
        private readonly Dictionary<int, string> reads = new Dictionary<int, string>();
        private int next;

        public DecodeHandle(DecodeDeviceCap capabilities)
        {
            if ((capabilities & DecodeDeviceCap.Barcode) == 0) throw new DecodeException("The device has no barcode decoder.");
        }

        internal int Store(string barcode)
        {
            reads[++next] = barcode;
            return next;
        }

        /// <summary>The text of a read, once.</summary>
        public string ReadString(int requestId, ref CodeId codeId)
        {
            if (!reads.TryGetValue(requestId, out string text)) throw new DecodeException("No read " + requestId + ".");
            reads.Remove(requestId);
            codeId = text.Length == 13 && text.All(char.IsDigit) ? CodeId.Ean13 : CodeId.Code128;
            return text;
        }

        public void Dispose()
        {
            reads.Clear();
        }
    }

    public class DecodeEventArgs : EventArgs
    {
        public DecodeEventArgs(int requestId)
        {
            RequestID = requestId;
        }

        public int RequestID { get; }
    }

    public delegate void DecodeEventHandler(object sender, DecodeEventArgs e);

    /// <summary>Posts each read of the handle to a window, as Scanned on its thread.</summary>
    public class DecodeEvent : IDisposable
    {
        private static readonly List<DecodeEvent> listening = new List<DecodeEvent>();
        private readonly DecodeHandle handle;
        private readonly Control target;

        public DecodeEvent(DecodeHandle handle, DecodeRequest request, Control target)
        {
            this.handle = handle;
            this.target = target;
            lock (listening) listening.Add(this);
        }

        public event DecodeEventHandler Scanned;

        public bool IsListening
        {
            get { lock (listening) return listening.Contains(this); }
        }

        public void StopScanListener()
        {
            lock (listening) listening.Remove(this);
        }

        public void Dispose()
        {
            StopScanListener();
        }

        /// <summary>A barcode read: each listener gets it as Scanned. Returns how many took it.</summary>
        public static int Scan(string barcode)
        {
            DecodeEvent[] all;
            lock (listening) all = listening.ToArray();
            foreach (DecodeEvent e in all)
            {
                var args = new DecodeEventArgs(e.handle.Store(barcode));
                if (e.target.InvokeRequired) e.target.Invoke((Action)(() => e.Scanned?.Invoke(e, args)));
                else e.Scanned?.Invoke(e, args);
            }
            return all.Length;
        }
    }
}
