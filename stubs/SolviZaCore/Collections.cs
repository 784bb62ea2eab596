// Stands in for the control framework's collection with change events (ListWithEvents) and its
// generic property-changed event arguments. A plain list that reports each insert, removal and
// clear after it happened.
using System;
using System.Collections;
using System.Collections.Generic;

namespace SolviZa
{
	public enum CollectionWithEventsChangedAction
	{
		InsertComplete,
		RemovedComplete,
		ClearComplete,
	}

	public class CollectionWithEventsChangedEventArgs<T> : EventArgs
	{
		public readonly CollectionWithEventsChangedAction Action;
		/// <summary>The element inserted or removed; default for a clear.</summary>
		public readonly T Element;
		public readonly int Index;

		public CollectionWithEventsChangedEventArgs( CollectionWithEventsChangedAction action, T element, int index )
		{
			Action = action;
			Element = element;
			Index = index;
		}
	}

	public class ListWithEvents<T> : IList<T>, IList
	{
		readonly List<T> list = new List<T>();

		public event EventHandler<CollectionWithEventsChangedEventArgs<T>> Changed;

		void Raise( CollectionWithEventsChangedAction action, T element, int index )
		{
			if( Changed != null )
				Changed( this, new CollectionWithEventsChangedEventArgs<T>( action, element, index ) );
		}

		public T this[ int index ]
		{
			get { return list[ index ]; }
			set
			{
				RemoveAt( index );
				Insert( index, value );
			}
		}

		public int Count
		{
			get { return list.Count; }
		}

		public bool IsReadOnly
		{
			get { return false; }
		}

		public void Add( T item )
		{
			Insert( list.Count, item );
		}

		public void AddRange( IEnumerable<T> items )
		{
			foreach( T item in items )
				Add( item );
		}

		public void Insert( int index, T item )
		{
			list.Insert( index, item );
			Raise( CollectionWithEventsChangedAction.InsertComplete, item, index );
		}

		public bool Remove( T item )
		{
			int index = list.IndexOf( item );
			if( index < 0 )
				return false;
			RemoveAt( index );
			return true;
		}

		public void RemoveAt( int index )
		{
			T item = list[ index ];
			list.RemoveAt( index );
			Raise( CollectionWithEventsChangedAction.RemovedComplete, item, index );
		}

		public void Clear()
		{
			list.Clear();
			Raise( CollectionWithEventsChangedAction.ClearComplete, default( T ), -1 );
		}

		public bool Contains( T item )
		{
			return list.Contains( item );
		}

		public int IndexOf( T item )
		{
			return list.IndexOf( item );
		}

		public void CopyTo( T[] array, int arrayIndex )
		{
			list.CopyTo( array, arrayIndex );
		}

		public IEnumerator<T> GetEnumerator()
		{
			return list.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return list.GetEnumerator();
		}

		#region IList (for designer serialization)

		object IList.this[ int index ]
		{
			get { return this[ index ]; }
			set { this[ index ] = (T)value; }
		}

		bool IList.IsFixedSize
		{
			get { return false; }
		}

		int IList.Add( object value )
		{
			Add( (T)value );
			return list.Count - 1;
		}

		bool IList.Contains( object value )
		{
			return value is T && Contains( (T)value );
		}

		int IList.IndexOf( object value )
		{
			return value is T ? IndexOf( (T)value ) : -1;
		}

		void IList.Insert( int index, object value )
		{
			Insert( index, (T)value );
		}

		void IList.Remove( object value )
		{
			if( value is T )
				Remove( (T)value );
		}

		bool ICollection.IsSynchronized
		{
			get { return false; }
		}

		object ICollection.SyncRoot
		{
			get { return this; }
		}

		void ICollection.CopyTo( Array array, int index )
		{
			( (ICollection)list ).CopyTo( array, index );
		}

		#endregion
	}

	/// <summary>Carries the value a property had before it changed; the new value is read from the sender.</summary>
	public class PropertyChangedEventArgs<T> : EventArgs
	{
		public readonly T OldValue;

		public PropertyChangedEventArgs( T oldValue )
		{
			OldValue = oldValue;
		}
	}

	public delegate void PropertyChangedEventHandler<T>( object sender, PropertyChangedEventArgs<T> e );
}
