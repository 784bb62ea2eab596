/*
 * Event data that carries the NavigationBarItem given at construction.
 */
namespace SolviZa
{
	using System;

	public class GroupedNavigationBarItemEventArgs : EventArgs
	{
		public readonly NavigationBarItem Item;
		public GroupedNavigationBarItemEventArgs(NavigationBarItem item)
		{
			Item = item;
		}
	}
}
