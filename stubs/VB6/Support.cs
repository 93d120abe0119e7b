// Stands in for Microsoft.VisualBasic.Compatibility.VB6 (Support module, FixedLengthString), which Mono does not ship.
using System;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    [StandardModule]
    public static class Support
    {
        /// <summary>
        /// Twips per pixel is fixed at 15, which matches a 96 DPI display; the real Support module
        /// derives it from the screen's resolution, so these conversions differ from it at other
        /// display scalings.
        /// </summary>
        const double TwipsPerPixel = 15.0;

        public static double PixelsToTwipsX(double x) { return x * TwipsPerPixel; }
        public static double PixelsToTwipsY(double y) { return y * TwipsPerPixel; }
        public static double TwipsToPixelsX(double x) { return x / TwipsPerPixel; }
        public static double TwipsToPixelsY(double y) { return y / TwipsPerPixel; }

        public static string GetItemString(ListBox lb, int index) { return lb.GetItemText(lb.Items[index]); }
        public static void SetItemString(ListBox lb, int index, string value) { lb.Items[index] = value; }

        public static Array CopyArray(Array source) { return source == null ? null : (Array)source.Clone(); }

        public static IntPtr GetHInstance() { return Marshal.GetHINSTANCE(typeof(Support).Module); }

        // VB6 Format: number styles go through Strings.Format; date styles use the VB6 tokens (mm is month unless after h or before s, hh is 24-hour, c, ddddd, ttttt).
        public static string Format(object expression, string style = "")
        {
            if (!(expression is DateTime) || string.IsNullOrEmpty(style)) return Strings.Format(expression, style ?? "");
            DateTime d = (DateTime)expression;
            if (style == "c") return Conversions.ToString(d);
            var f = DateTimeFormatInfo.CurrentInfo;
            var sb = new StringBuilder();
            char last = ' ';
            for (int i = 0; i < style.Length; )
            {
                char c = style[i], lc = char.ToLowerInvariant(c);
                int n = 1;
                while (i + n < style.Length && char.ToLowerInvariant(style[i + n]) == lc && "dmhsyt".IndexOf(lc) >= 0) n++;
                switch (lc)
                {
                    case 'd': sb.Append(n >= 5 ? d.ToString("d") : d.ToString(n == 1 ? "%d" : new string('d', n))); break;
                    case 'm':
                        if (last == 'h' || NextIsSeconds(style, i + n)) sb.Append(d.ToString(n == 1 ? "%m" : "mm"));
                        else sb.Append(d.ToString(n == 1 ? "%M" : new string('M', Math.Min(n, 4))));
                        break;
                    case 'h': sb.Append(d.ToString(n == 1 ? "%H" : "HH")); break;
                    case 's': sb.Append(d.ToString(n == 1 ? "%s" : "ss")); break;
                    case 'y': sb.Append(d.ToString(n <= 2 ? "yy" : "yyyy")); break;
                    case 't': sb.Append(n >= 5 ? d.ToString("T") : new string(c, n)); break;
                    case ':': sb.Append(f.TimeSeparator); break;
                    case '/': sb.Append(f.DateSeparator); break;
                    default: sb.Append(c); break;
                }
                if (char.IsLetter(c)) last = lc;
                i += n;
            }
            return sb.ToString();
        }

        static bool NextIsSeconds(string s, int i)
        {
            while (i < s.Length && !char.IsLetter(s[i])) i++;
            return i < s.Length && char.ToLowerInvariant(s[i]) == 's';
        }
    }

    public class FixedLengthString
    {
        readonly int m_length;
        string m_value;

        public FixedLengthString(int length) { m_length = length; m_value = new string('\0', length); }

        public string Value
        {
            get { return m_value; }
            set { string v = value ?? ""; m_value = v.Length >= m_length ? v.Substring(0, m_length) : v.PadRight(m_length); }
        }
    }
}
