/*
 * Marks a single method with a name fixed at construction and an optional settable description.
 */
using System;

namespace Obnolix.ApiWrapper
{
	[AttributeUsage(AttributeTargets.Method, AllowMultiple = false)]
	public sealed class InteractiveCommandAttribute : Attribute
	{
		public InteractiveCommandAttribute(string name)
		{
			Name = name;
		}

		public string Name { get; private set; }

		public string Description { get; set; }
	}
}
