/*
 * Tags one method per attribute as a command, passing its name and description to the base
 * attribute.
 */
using System;
using Evdavik.GlobalRes;

namespace Evdavik.Commands
{
	[AttributeUsage(AttributeTargets.Method, AllowMultiple = false)]
	class CommandAttribute : EnumClassAttribute
	{
		public CommandAttribute(string name, string description) : base(name, description) { }

		/// <summary>
		/// Returns the same "Command" label whatever name the constructor received.
		/// </summary>
		public override string EnumName { get { return "Command"; } }
	}
}
