// The host-level screens of the parts that the host opens itself (page background, menu editor,
// new page, palette ...): a menu name, the argument that opens it from the command line and how
// to open it. Each part adds its entries in a file of its own (Screens.NNN_Name.cs) through
// Register.
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using LMHypKernelWrp11;

namespace Host
{
    public static partial class Screens
    {
        public class Entry
        {
            public string Menu;
            public string Argument;
            public Action<CLMKernel, IWin32Window> Open;
        }

        private static List<Entry> s_all;

        /// <summary>Every registered screen; reading it runs the registrations of all the parts' files.</summary>
        public static List<Entry> All => s_all ?? (s_all = new List<Entry>());

        private static Entry Register(string menu, string argument, Action<CLMKernel, IWin32Window> open)
        {
            var entry = new Entry { Menu = menu, Argument = argument, Open = open };
            All.Add(entry);
            return entry;
        }
    }
}
