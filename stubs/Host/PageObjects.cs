// The page objects the host offers in its Insert menu: a name, the plug-in's dllname and how to
// create it. Each page-object part adds its line here when it joins the host.
using System;
using System.Collections.Generic;
using KernelManageObject;

namespace Host
{
    public static class PageObjects
    {
        public class Entry
        {
            public string Name;
            public string DllName;
            public Func<CLMManageObject> Create;
        }

        public static readonly List<Entry> All = new List<Entry>
        {
        };

        public static CLMManageObject Create(string dllname)
        {
            var entry = All.Find(e => string.Equals(e.DllName, dllname, StringComparison.OrdinalIgnoreCase));
            return entry?.Create();
        }
    }
}
