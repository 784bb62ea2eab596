using System;
using System.Collections.Generic;

namespace Syteren.HtmlCaptureNet
{
    //add a class to set/get cookies
    public class CookieManager
    {
        /// <summary>
        /// Keys are compared exactly as given, so two spellings of the same address are stored
        /// separately.
        /// </summary>
        private Dictionary<string, string> cookies = new Dictionary<string, string>();

        public string this[string url]
        {
            get
            {
                if (string.IsNullOrEmpty(url))
                    throw new ArgumentException("url");
                string s = null;
                // An unknown url reads back as null rather than throwing.
                cookies.TryGetValue(url, out s);
                return s;
            }
            set
            {
                if (string.IsNullOrEmpty(url))
                    throw new ArgumentException("url");
                if (!string.IsNullOrEmpty(value))
                    TraceLogger.LogInfo("Adding cookie:{0} to cachedcookies for url:{1}", new object[] { "<hidden>", url });
                else
                    TraceLogger.LogInfo("Clearing cached cookte on url {0}", new object[] { url });

                // Setting null or empty keeps the key, so the url still appears in GetNames and
                // reads back as that value.
                cookies[url] = value;
            }
        }

        internal string[] GetNames()
        {
            // The array is a copy of the keys, so later changes to the store leave it unchanged.
            string[] s = new string[cookies.Count];
            cookies.Keys.CopyTo(s, 0);
            return s;
        }
    }
}
