using System;
using System.Text;

namespace MelsaRia.Tools
{
    /// <summary>
    /// String buffers for the native calls: a NUL-filled string of a fixed size for a struct field,
    /// and a StringBuilder of that capacity for an out-parameter the engine fills.
    /// </summary>
    internal static class axString
    {
        public static void InitStr(int size, ref string s, out StringBuilder sb)
        {
            InitStr("", size, ref s, out sb);
        }

        public static void InitStr(string init, int size, ref string s, out StringBuilder sb)
        {
            init = init ?? "";
            if (init.Length > size)
                init = init.Substring(0, size);
            s = init.PadRight(size, '\0');
            sb = new StringBuilder(init, size);
        }
    }

    internal static class axConvert
    {
        /// <summary>
        /// The ANSI bytes of s, cut or NUL-padded to exactly len bytes; null gives len NULs.
        /// </summary>
        public static byte[] StrToByteArray(string s, int len)
        {
            var bytes = new byte[len];
            if (!String.IsNullOrEmpty(s))
                Encoding.Default.GetBytes(s, 0, Math.Min(s.Length, len), bytes, 0);
            return bytes;
        }
    }
}
