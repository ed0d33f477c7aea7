/*
 * Maps recorded type names to runtime types during deserialization. It rewrites certain older
 * namespace prefixes and one collection type name, then resolves the adjusted name within the
 * given assembly.
 */
using System;
using System.Runtime.Serialization;

namespace Melvevan.Libraries.VelviTia.Serialization;

public sealed class DefaultSerializationBinder : SerializationBinder
{
	public override Type BindToType(string assemblyName, string typeName)
	{
		typeName = typeName.Replace("GPT.Two.Libraries", "GPT.Libraries");
		typeName = typeName.Replace("GPT.Libraries.GenXConnectors.CustomProperties.CustomPropertyCollection", "GPT.Libraries.GenXConnectors.CustomPropertyCollection");

		// Type names under this prefix are resolved from the assembly of that name, whatever
		// assembly the stream recorded.
		if (typeName.StartsWith("Spicy.ORM"))
		{
			typeName = typeName.Replace("Spicy.ORM", "Spicy.ORM");
			assemblyName = "Spicy.ORM";
		}

		// Returns null when the combined name does not resolve.
		return Type.GetType($"{typeName}, {assemblyName}");
	}
}
