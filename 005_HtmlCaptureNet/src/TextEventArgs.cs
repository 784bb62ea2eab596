/*
 * Event data holding one string, which is given at construction and read through GetText.
 */
using System;

internal sealed class TextEventArgs : EventArgs
{
	private string m_newVal;
	internal TextEventArgs(string newVal)
	{
		this.m_newVal = newVal;
	}
	public string GetText()
	{
		return this.m_newVal;
	}
}
