// Stands in for the window-message delivery of user32 SendMessage; called by libuser32.so (user32.c).
// Runs the target control's WndProc on its UI thread and returns when it has handled the message.
using System;
using System.Reflection;
using System.Windows.Forms;

public static class User32Send
{
	static readonly MethodInfo wndproc = typeof(Control).GetMethod("WndProc", BindingFlags.Instance | BindingFlags.NonPublic);

	public static IntPtr Send(IntPtr h, int msg, IntPtr wp, IntPtr lp)
	{
		Control c = Control.FromHandle(h);
		if (c == null || c.IsDisposed) return IntPtr.Zero;
		object[] a = { Message.Create(h, msg, wp, lp) };
		MethodInvoker call = delegate { wndproc.Invoke(c, a); };
		try
		{
			if (c.InvokeRequired) c.Invoke(call); else call();
		}
		catch (Exception e)
		{
			Console.Error.WriteLine("SendMessage " + msg + ": " + (e.InnerException ?? e));
			return IntPtr.Zero;
		}
		return ((Message)a[0]).Result;
	}
}
