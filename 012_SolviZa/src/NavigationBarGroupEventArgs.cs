/*
 * Event data carrying the NavigationBarGroup that the event concerns, fixed when constructed.
 */
using System;

namespace SolviZa
{
    /// <exclude/>
    public class NavigationBarGroupEventArgs : EventArgs
    {
        public readonly NavigationBarGroup Group;

        public NavigationBarGroupEventArgs(NavigationBarGroup group)
        {
            Group = group;
        }
    }
}
