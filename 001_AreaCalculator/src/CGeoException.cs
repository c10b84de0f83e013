/*
 * Exception type for area calculations, derived from ApplicationException.
 */
using System;

namespace AreaCalculator
{
    public class CGeoException : ApplicationException
    {
		public CGeoException():base()
		{
		}
		
		/// <summary>
		/// Only this constructor appends a newline and a fixed no-valid-return note to the message.
		/// </summary>
		public CGeoException (string msg) : base(msg + "\nThere is no valid return value available!")
		{
		}
	    public CGeoException(string msg, Exception inner):base(msg, inner)
		{
		}
    }
}
