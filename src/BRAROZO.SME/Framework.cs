using System;
using System.ComponentModel;

namespace BRAROZO.SME
{
	/// <summary>
	/// Implemented by every business object that is saved and deleted on its own.
	/// </summary>
	public interface IObject
	{
	}

	/// <summary>
	/// Raised by a business object after it is saved, with the object itself.
	/// </summary>
	public delegate void AfterSaveEventHandler(IObject me);

	/// <summary>
	/// Raised by a business object before it is deleted, with the object itself.
	/// </summary>
	public delegate void BeforeDeleteEventHandler(IObject me);

	/// <summary>
	/// Raised by a code after it is saved, with the code itself.
	/// </summary>
	public delegate void AfterCodeSaveEvent(IEditableObject code);

	/// <summary>
	/// Raised by a code before it is deleted, with the code itself.
	/// </summary>
	public delegate void BeforeCodeDeleteEvent(IEditableObject code);

	/// <summary>
	/// Names the business class a list class, or a property, belongs to.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class | AttributeTargets.Property)]
	public class TypedCollectionAttribute : Attribute
	{
		private Type collectionType;

		public TypedCollectionAttribute(Type collectionType)
		{
			this.collectionType = collectionType;
		}

		public Type CollectionType
		{
			get { return collectionType; }
		}
	}

	/// <summary>
	/// Marks whether a property is one of those a list of its class displays.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class | AttributeTargets.Property)]
	public class DisplayPropertyCollectionAttribute : Attribute
	{
		private bool display;

		public DisplayPropertyCollectionAttribute(bool display)
		{
			this.display = display;
		}

		public bool Display
		{
			get { return display; }
		}
	}
}
