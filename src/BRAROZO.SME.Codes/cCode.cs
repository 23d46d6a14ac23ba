/*
 * Base for the code records. It tracks the new, editing and changed flags and the editing mode,
 * and collects exceptions in a queue while raising NewMessage for each one. Derived classes
 * override the empty IEditableObject methods and call AddMessage from their error handlers.
 */
using System;
using System.ComponentModel;

namespace BRAROZO.SME.Codes
{
	[Serializable] 
	public class cCode : IEditableObject
	{
		private	ExceptionEnqueued	exception_event;
		private ExceptionQueue		exQueue = new ExceptionQueue();

		private	EditingMode			currentMode = EditingMode.Update;

		private bool				boolIsNew = true;
		private bool				boolIsEditing = false;
		private bool				hasChanged = false;

		public	cCode()
		{
			// Registering NewException here means exception_event is not null when AddMessage
			// invokes it, and every queued exception is also written to the console.
			exception_event += new ExceptionEnqueued(NewException);
		}

		public	ExceptionQueue		MessageQueue {get{return exQueue;}}
		public	event ExceptionEnqueued NewMessage
		{
			add
			{
				exception_event = (ExceptionEnqueued) Delegate.Combine(exception_event, value);
			}
			remove	
			{	
				exception_event = (ExceptionEnqueued) Delegate.Remove(exception_event, value);
			}
		}

		public bool			IsNew 
		{
			get	{ return boolIsNew; } set	{ boolIsNew = value;	}
		}
		
		public bool			IsEditing 
		{
			get { return boolIsEditing; } set { boolIsEditing = value; }
		}

		public bool			HasChanged
		{
			get { return hasChanged; } set	{ hasChanged = value; }
		}

		public string		Message		
		{
			get
			{ 
				// Returns the message of the entry at index Length-1, or an empty string when
				// nothing has been queued.
				if (exQueue.Length > 0)
					return exQueue[exQueue.Length-1].Message;
				else 
					return "";
			}
		}

		public	EditingMode	CurrentMode 
		{
			get { return currentMode;	} set {	currentMode = value;	}
		}

		public	void		AddMessage(Exception ex)
		{
			exQueue.Add(ex);			
			exception_event(ex);
		}
	
		private void NewException(Exception ex)
		{
			System.Console.WriteLine(ex.ToString());
		}

		public virtual	void EndEdit() {}
		public virtual	void	CancelEdit() {}			
		public virtual	void	BeginEdit() {}			
		
	}
}
