// Stands in for the Internet Transfer Control (MSINET.OCX, AxInetCtlsObjects.AxInet): an invisible
// control whose OpenURL really fetches the URL with WebRequest.
using System;
using System.IO;
using System.Net;
using System.Windows.Forms;

namespace InetCtlsObjects
{
    public enum AccessConstants { icUseDefault = 0, icDirect = 1, icNamedProxy = 2 }
    public enum DataTypeConstants { icString = 0, icByteArray = 1 }
}

namespace AxInetCtlsObjects
{
    using InetCtlsObjects;

    public class AxInet : Control, System.ComponentModel.ISupportInitialize
    {
        public AccessConstants AccessType { get; set; }
        public string Proxy { get; set; }
        public bool StillExecuting { get; private set; }
        public AxHost.State OcxState { get; set; }

        public AxInet() { Visible = false; }

        public void BeginInit() { }
        public void EndInit() { }

        // Answers the body as a String, or as a Byte array for icByteArray; "" when the request fails.
        public object OpenURL(string url, object dataType = null)
        {
            StillExecuting = true;
            try
            {
                var request = WebRequest.Create(url);
                if (AccessType == AccessConstants.icDirect)
                    request.Proxy = null;
                else if (AccessType == AccessConstants.icNamedProxy && !string.IsNullOrEmpty(Proxy))
                    request.Proxy = new WebProxy(Proxy.Contains("://") ? Proxy : "http://" + Proxy);
                using (var response = request.GetResponse())
                using (var stream = response.GetResponseStream())
                using (var memory = new MemoryStream())
                {
                    stream.CopyTo(memory);
                    if (dataType != null && Convert.ToInt32(dataType) == (int)DataTypeConstants.icByteArray)
                        return memory.ToArray();
                    return System.Text.Encoding.UTF8.GetString(memory.ToArray());
                }
            }
            catch (Exception)
            {
                // This stub answers "" on any failure, whereas the real control raises a run-time
                // error from OpenURL.
                return "";
            }
            finally
            {
                StillExecuting = false;
            }
        }
    }
}
