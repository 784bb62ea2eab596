// The page objects the host offers in its Insert menu: a name, the plug-in's dllname and how to
// create it. Each page-object part adds its entry in a file of its own (PageObjects.NNN_Name.cs)
// through Register.
using System;
using System.Collections.Generic;
using KernelManageObject;

namespace Host
{
    public static partial class PageObjects
    {
        public class Entry
        {
            public string Name;
            public string DllName;
            public Func<CLMManageObject> Create;
        }

        private static List<Entry> s_all;

        /// <summary>Every registered page object; reading it runs the registrations of all the parts' files.</summary>
        public static List<Entry> All => s_all ?? (s_all = new List<Entry>());

        private static Entry Register(string name, string dllname, Func<CLMManageObject> create)
        {
            var entry = new Entry { Name = name, DllName = dllname, Create = create };
            All.Add(entry);
            return entry;
        }

        public static CLMManageObject Create(string dllname)
        {
            var entry = All.Find(e => string.Equals(e.DllName, dllname, StringComparison.OrdinalIgnoreCase));
            return entry?.Create();
        }
    }
}
