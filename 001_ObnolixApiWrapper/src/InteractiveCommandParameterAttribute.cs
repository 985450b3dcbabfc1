/*
 * Attaches a name, fixed at construction, and an optional description to a method.
 */
using System;

namespace Obnolix.ApiWrapper
{
	/// <summary>
	/// Unlike the command attribute, several of these may be stacked on one method.
	/// </summary>
	[AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
	public sealed class InteractiveCommandParameterAttribute : Attribute
	{
		public InteractiveCommandParameterAttribute(string name)
		{
			Name = name;
		}

		public string Name { get; private set; }

		public string Description { get; set; }
	}
}
