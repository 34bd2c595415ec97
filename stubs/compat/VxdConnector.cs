// Stands in for the filtering driver's connector (VXDCONNECTORLPLib.Connector), a device this
// machine does not have: it journals every call as one line in VxD.log in the system temp folder
// and answers what callers read back (alive code 770, the key last set).
using System;
using System.IO;
using System.Runtime.InteropServices;

namespace VXDCONNECTORLPLib
{
    public class Connector
    {
        public static string JournalPath { get { return Path.Combine(Path.GetTempPath(), "VxD.log"); } }
        static int globalKey;

        static void Journal(string line)
        {
            lock (typeof(Connector))
                File.AppendAllText(JournalPath, DateTime.Now.ToString("s") + " " + line + Environment.NewLine);
        }

        public void Init() { Journal("Init"); }

        public void Action(int code, [Optional, DefaultParameterValue(0)] ref int a, [Optional, DefaultParameterValue(0)] ref int b,
            [Optional, DefaultParameterValue(0)] ref int c, [Optional, DefaultParameterValue(0)] ref int d,
            [Optional, DefaultParameterValue(0)] ref int e, [Optional, DefaultParameterValue(0)] ref int f)
        {
            Journal("Action " + code + " " + a + " " + b + " " + c + " " + d + " " + e + " " + f);
            if (code == 124)
                a = 770;
            else if (code == 142)
                globalKey = a;
            else if (code == 143)
                a = globalKey;
        }

        public void AddURL(string url, int protocol, int mode, int port)
        {
            Journal("AddURL " + url + " " + protocol + " " + mode + " " + port);
        }

        public void EnableURL(string url) { Journal("EnableURL " + url); }
        public void DisableURL(string url) { Journal("DisableURL " + url); }

        public void GetProductCode(string name, ref string code)
        {
            Journal("GetProductCode " + name);
            code = "";
        }
    }
}
