// Stands in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility.VB6), which is
// not on this machine: the members cydeTo calls, written from its callers.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    [Microsoft.VisualBasic.CompilerServices.StandardModule]
    public static class Support
    {
        static float Dpi(bool x)
        {
            using (var g = Graphics.FromHwnd(IntPtr.Zero))
                return x ? g.DpiX : g.DpiY;
        }

        // 1440 twips make an inch, so at 96 DPI one pixel is 15 twips.
        public static double TwipsPerPixelX() { return 1440.0 / Dpi(true); }
        public static double TwipsPerPixelY() { return 1440.0 / Dpi(false); }
        public static int TwipsToPixelsX(double twips) { return (int)Math.Round(twips / TwipsPerPixelX()); }
        public static int TwipsToPixelsY(double twips) { return (int)Math.Round(twips / TwipsPerPixelY()); }
        public static double PixelsToTwipsX(double pixels) { return pixels * TwipsPerPixelX(); }
        public static double PixelsToTwipsY(double pixels) { return pixels * TwipsPerPixelY(); }

        public static string Format(object expression, string style = "")
        {
            return Strings.Format(expression, style);
        }

        public static void ShowForm(Form form, int modal = 0, Form owner = null)
        {
            if (modal == 1)
                form.ShowDialog(owner);
            else
                form.Show(owner);
        }

        public static string GetItemString(ComboBox list, int index)
        {
            return index >= 0 && index < list.Items.Count ? list.GetItemText(list.Items[index]) : "";
        }
    }

    public class FixedLengthString
    {
        readonly int length;
        string value;

        public FixedLengthString(int length)
        {
            this.length = length;
            value = new string('\0', length);
        }

        // The text is padded with spaces or cut to the fixed length, as in VB6.
        public string Value
        {
            get { return value; }
            set { this.value = (value ?? "").Length >= length ? value.Substring(0, length) : value.PadRight(length); }
        }

    }

    public class ControlArray<T> : Component, ISupportInitialize where T : Control
    {
        protected readonly Dictionary<T, short> indexes = new Dictionary<T, short>();

        public ControlArray(IContainer container) { if (container != null) container.Add(this); }

        public virtual void SetIndex(T control, short index) { indexes[control] = index; }
        public short GetIndex(T control) { return indexes[control]; }

        public T this[short index]
        {
            get { foreach (var p in indexes) if (p.Value == index) return p.Key; return null; }
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    public class RadioButtonArray : ControlArray<RadioButton>
    {
        public event EventHandler CheckedChanged;

        public RadioButtonArray(IContainer container) : base(container) { }

        /// <summary>
        /// This stub forwards only each button's CheckedChanged to the array, hooking it once when
        /// the button is first indexed. The library's RadioButtonArray also raises the buttons'
        /// other events through the array, such as Click.
        /// </summary>
        public override void SetIndex(RadioButton control, short index)
        {
            if (!indexes.ContainsKey(control))
                control.CheckedChanged += (s, e) => { if (CheckedChanged != null) CheckedChanged(s, e); };
            base.SetIndex(control, index);
        }
    }

    public class LabelArray : ControlArray<Label>
    {
        public LabelArray(IContainer container) : base(container) { }
    }
}
