// Stands in for the external programs cydeTo starts (RemoteWellavio.exe, intvlp.exe,
// intvlp_x64.exe, dwins.exe, Setup7.exe, msiexec.exe, the dial-up "start", the browser): it
// appends the name it was started under and its arguments to programs.log in the system temp
// folder and exits 0. stubs/run.sh places it under those names.
using System;
using System.IO;

static class FakeApp
{
    static int Main(string[] args)
    {
        string name = Environment.GetEnvironmentVariable("FAKEAPP_NAME") ?? "program";
        File.AppendAllText(Path.Combine(Path.GetTempPath(), "programs.log"),
            DateTime.Now.ToString("s") + " " + name + " " + string.Join(" ", args) + Environment.NewLine);
        return 0;
    }
}
