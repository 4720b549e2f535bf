// Plain stand-in for the helper programs the code starts: the licence programs (PrilavelAdmin.exe,
// PrilavelTrialMsg.exe, PrilavelEndOfTrial.exe, cyvador5_keyerr.exe, the FenriRex popup programs) and
// ..\logmon2\logmon2.exe. It only prints its name and what it was given.
using System;

class StandIn
{
	static void Main(string[] args)
	{
		Console.WriteLine(AppDomain.CurrentDomain.FriendlyName + ": " + string.Join(" ", args));
	}
}
