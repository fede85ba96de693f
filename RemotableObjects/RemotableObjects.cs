using System;
using System.Collections.Generic;

namespace RemotableObjects
{
	/// <summary>Receives the messages that clients hand to the service.</summary>
	public interface IObserver
	{
		void Notify(string text);
	}

	/// <summary>
	/// The observers of the process that serves MyRemotableObject: each message a client hands in
	/// reaches every observer attached.
	/// </summary>
	public static class Cache
	{
		private static readonly List<IObserver> observers = new List<IObserver>();

		public static void Attach(IObserver observer)
		{
			lock (observers) observers.Add(observer);
		}

		public static void Notify(string text)
		{
			IObserver[] all;
			lock (observers) all = observers.ToArray();
			foreach (IObserver observer in all) observer.Notify(text);
		}
	}

	/// <summary>
	/// The remoting object a service registers (e.g. well-known "DorveTix" on TCP 8080): a client
	/// calls Notify on it, and the message goes to the service's Cache.
	/// </summary>
	public class MyRemotableObject : MarshalByRefObject
	{
		public void Notify(string text)
		{
			Cache.Notify(text);
		}
	}
}
