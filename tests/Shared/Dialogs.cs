using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

/// <summary>
/// Answers the modal windows (message boxes, dialogs) that a form under test opens, in the order
/// given; one that no answer was given for is closed with OK. Each window's text is kept in Seen.
/// </summary>
public static class Dialogs
{
    public static readonly List<string> Seen = new List<string>();
    private static readonly Queue<Action<Form>> answers = new Queue<Action<Form>>();
    private static readonly HashSet<Form> handled = new HashSet<Form>();
    private static Timer timer;
    private static System.Threading.Thread timerThread;

    /// <summary>Queues answers; with none, just starts answering (with OK) on this thread.</summary>
    public static void Answer(params Action<Form>[] steps)
    {
        foreach (Action<Form> step in steps) answers.Enqueue(step);
        if (timer == null || timerThread != System.Threading.Thread.CurrentThread)
        {
            timer?.Dispose();
            timerThread = System.Threading.Thread.CurrentThread;
            timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) => Check();
            timer.Start();
        }
    }

    public static Action<Form> Result(DialogResult result) => f => f.DialogResult = result;

    public static void Reset()
    {
        answers.Clear();
        Seen.Clear();
    }

    /// <summary>The message of a message box, or the caption of another window.</summary>
    public static string Message(Form f)
    {
        FieldInfo text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
        return text == null ? f.Text : (string)text.GetValue(f);
    }

    private static void Check()
    {
        foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
        {
            if (!f.Modal || !f.Visible || handled.Contains(f)) continue;
            handled.Add(f);
            Seen.Add(Message(f));
            Action<Form> step = answers.Count > 0 ? answers.Dequeue() : Result(DialogResult.OK);
            // Run from the window's own loop, not this tick, so that the windows a step opens
            // are answered too.
            f.BeginInvoke(new Action(() => step(f)));
        }
    }
}
