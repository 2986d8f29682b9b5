/*
 * Holds one item to be logged: a member name, the object it is read from, whether that member is a
 * property or a method, and for a method the argument values. Nothing in the class changes these
 * after construction.
 */
using System;

namespace Pririro.Fiscal.ECF
{
	internal class LogField
	{
		public LogField (string fieldName, Object instance)
		{
			this.fieldName = fieldName;
			this.instance = instance;
		}

		/// <summary>
		/// The two-argument constructor leaves fieldType at its default, Property, because Property
		/// is the enum's first member (value 0).
		/// </summary>
		public LogField (string fieldName, Object instance, FieldType fieldType) : this (fieldName, instance)
		{
			this.fieldType = fieldType;
		}

		/// <summary>
		/// A parameter array always marks the entry as a Method. Parameters stays null for entries
		/// made by the other two constructors.
		/// </summary>
		public LogField (string fieldName, Object instance, Object[] parameters) : this (fieldName, instance)
		{
			fieldType = FieldType.Method;
			this.parameters = parameters;
		}

		#region Atributos
		string fieldName;
		FieldType fieldType;
		object instance;
		object[] parameters;
		#endregion

		#region Propriedades
		internal string FieldName
		{
			get
			{
				return fieldName;
			}

		}

		internal object Instance
		{
			get
			{
				return instance;
			}

		}

		internal object[] Parameters
		{
			get
			{
				return parameters;
			}

		}

		internal FieldType Type
		{
			get
			{
				return fieldType;
			}

		}
		#endregion

		#region Enums
		internal enum FieldType {Property, Method}
		#endregion
	}
}
