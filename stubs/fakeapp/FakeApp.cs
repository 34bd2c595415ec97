// Stands in for the external programs cydeTo starts (RemoteWellavio.exe, intvlp.exe,
// intvlp_x64.exe, dwins.exe, Setup7.exe, msiexec.exe, the dial-up "start", the browser): it
// appends the name it was started under (FAKEAPP_NAME, else the name of the file it runs as) and
// its arguments to programs.log in the system temp folder and exits 0. stubs/run.sh places it
// under those names. As the update package Setup7.exe (the build puts it where the stand-in
// server serves Updates/Setup7.exe), "/split DIR" writes the package Ntvsrv.msi into DIR.
using System;
using System.IO;
using System.Reflection;

static class FakeApp
{
    static int Main(string[] args)
    {
        string name = Environment.GetEnvironmentVariable("FAKEAPP_NAME") ?? Path.GetFileName(Assembly.GetEntryAssembly().Location);
        File.AppendAllText(Path.Combine(Path.GetTempPath(), "programs.log"),
            DateTime.Now.ToString("s") + " " + name + " " + string.Join(" ", args) + Environment.NewLine);
        int split = Array.IndexOf(args, "/split");
        if (split >= 0 && split + 1 < args.Length)
            File.WriteAllText(Path.Combine(args[split + 1], "Ntvsrv.msi"), "stand-in Ntvsrv package" + Environment.NewLine);
        return 0;
    }
}
