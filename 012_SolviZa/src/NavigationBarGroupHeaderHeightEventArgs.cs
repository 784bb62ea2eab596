/*
 * Event data for a group with a settable nullable header height, which stays null until something
 * assigns a value.
 */
namespace SolviZa
{
    /// <exclude/>
    public class NavigationBarGroupHeaderHeightEventArgs : NavigationBarGroupEventArgs
    {
        public NavigationBarGroupHeaderHeightEventArgs(NavigationBarGroup group)
            : base(group)
        {
        }

        private int? _groupHeaderHeight;
        public int? GroupHeaderHeight
        {
            get { return _groupHeaderHeight; }
            set { _groupHeaderHeight = value; }
        }
    }
}
