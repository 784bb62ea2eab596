/*
 * Provides one shared COM-visible object whose default dispatch member takes a message, url and
 * line number and returns true without using them.
 */
namespace Syteren.HtmlCaptureNet.IE
{
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDispatch)]
    [System.Runtime.InteropServices.ComVisible(true)]
    public class DummyErrorHandler
    {
        //singleton
        private DummyErrorHandler() { }

        private static DummyErrorHandler instance = new DummyErrorHandler();

        public static DummyErrorHandler Instance
        {
            get
            {
                if (instance == null)
                    instance = new DummyErrorHandler();
                return instance;
            }
        }

        /// <summary>
        /// Dispatch ID 0 makes Invoke the default member, so a COM caller that invokes the object
        /// itself reaches this method.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0)]
        public bool Invoke(object msg, object url, object lineno)
        {
            //be quiet
            return true;
        }
    }
}
