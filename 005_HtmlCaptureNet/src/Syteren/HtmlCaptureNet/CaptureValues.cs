/*
 * Holds the capture settings as three small value types: a proxy host and port, a user name and
 * password, and four integer margins. Each constructor stores its arguments unchanged, and the
 * properties only read them back.
 */
namespace Syteren.HtmlCaptureNet
{
    public partial struct Proxy
    {
        /// <summary>
        /// Neither argument is checked. A null or empty host makes IsEmpty true whatever the port,
        /// and any port value, even 0 or negative, is kept.
        /// </summary>
        public Proxy(string hostName, int port)
        {
            this.host = hostName;
            this.port = port;
        }

        public string HostName
        {
            get { return host; }
        }

        public int Port
        {
            get { return port; }
        }

        /// <summary>
        /// True without a host name; the browser then uses a direct connection.
        /// </summary>
        public bool IsEmpty
        {
            get { return string.IsNullOrEmpty(host); }
        }
    }

    public partial struct Credential
    {
        /// <summary>
        /// A password given with a null or empty user name is still stored, yet IsEmpty is true.
        /// </summary>
        public Credential(string userName, string password)
        {
            this.userName = userName;
            this.password = password;
        }

        public string Username
        {
            get { return userName; }
        }

        public string Password
        {
            get { return password; }
        }

        /// <summary>
        /// True without a user name; the browser is then given no credentials.
        /// </summary>
        public bool IsEmpty
        {
            get { return string.IsNullOrEmpty(userName); }
        }
    }

    public partial struct Margin
    {
        /// <summary>
        /// Negative values are kept as given.
        /// </summary>
        public Margin(int left, int top, int right, int bottom)
        {
            this.left = left;
            this.top = top;
            this.right = right;
            this.bottom = bottom;
        }

        public int Left
        {
            get { return left; }
        }

        public int Top
        {
            get { return top; }
        }

        public int Right
        {
            get { return right; }
        }

        public int Bottom
        {
            get { return bottom; }
        }
    }
}
