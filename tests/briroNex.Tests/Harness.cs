using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace briroNex.Tests;

/// <summary>
/// A pseudo-terminal in the receiver's place: the program opens its device as the serial port,
/// and disposing it is the receiver going away. SerialPort opens it under the LD_PRELOAD library
/// in stubs/.
/// </summary>
internal sealed class Receiver : IDisposable
{
    [DllImport("libc")] private static extern int openpty(out int master, out int slave, IntPtr name, IntPtr termios, IntPtr size);
    [DllImport("libc")] private static extern IntPtr ptsname(int fd);
    [DllImport("libc")] private static extern IntPtr write(int fd, byte[] data, IntPtr count);
    [DllImport("libc")] private static extern int close(int fd);

    private readonly int master;
    private readonly int slave;
    public readonly string PortName;

    public Receiver()
    {
        Assert.Equal(0, openpty(out master, out slave, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero));
        PortName = Marshal.PtrToStringAnsi(ptsname(master))!;
    }

    public void Send(string hex)
    {
        byte[] data = Harness.Bytes(hex);
        write(master, data, (IntPtr)data.Length);
    }

    public void Dispose()
    {
        close(slave);
        close(master);
    }
}

/// <summary>
/// Shows a MainForm and runs its messages for a test; each message box it opens is read into
/// Messages and closed.
/// </summary>
internal sealed class Harness : IDisposable
{
    public readonly MainForm Form = new MainForm();
    public readonly List<string> Messages = new List<string>();
    private readonly System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 20 };

    public Harness()
    {
        timer.Tick += (sender, e) =>
        {
            foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f != Form).ToList())
            {
                // The message is the one text field of the box that is set.
                Messages.Add(box.GetType().GetFields(BindingFlags.Instance | BindingFlags.NonPublic)
                    .Where(f => f.FieldType == typeof(string)).Select(f => (string?)f.GetValue(box)).Single(t => !string.IsNullOrEmpty(t))!);
                box.Close();
            }
        };
        timer.Start();
        Form.Show();
    }

    public static byte[] Bytes(string hex) => Enumerable.Range(0, hex.Length / 2).Select(i => Convert.ToByte(hex.Substring(i * 2, 2), 16)).ToArray();

    public static T Field<T>(object owner, string name) => (T)owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic)!.GetValue(owner)!;

    public T Get<T>(string name) => Field<T>(Form, name);

    public void Click(string button) => Get<Button>(button).PerformClick();

    public List<string> Icaos() => Get<DataGridView>("aircraftDGV").Rows.Cast<DataGridViewRow>().Where(r => !r.IsNewRow).Select(r => (string)r.Cells[1].Value).ToList();

    public void Start(Receiver receiver)
    {
        Get<ComboBox>("comComboBox").Text = receiver.PortName;
        Click("startButton");
        Assert.True(Get<Button>("stopButton").Enabled);
    }

    /// <summary>
    /// Runs the form's messages until the condition holds, for five seconds at most.
    /// </summary>
    public void WaitFor(Func<bool> condition)
    {
        Stopwatch watch = Stopwatch.StartNew();
        while (!condition())
        {
            Assert.True(watch.ElapsedMilliseconds < 5000, "timed out");
            Application.DoEvents();
            Thread.Sleep(10);
        }
    }

    public void Dispose()
    {
        timer.Dispose();
        Form.Close();
    }
}
