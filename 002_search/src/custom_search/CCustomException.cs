using System;

namespace custom_exception
{
	/// <summary>
	/// Exception that callers rethrow through. Callers write a numeric error id before a pipe in
	/// Source ("1625|System.Xml"); Rethrow carries that id in ErrorID.
	/// </summary>
	public class CCustomException : Exception
	{
		private const char PIPE = '|';
		private uint errorID;

		public CCustomException(uint errorID, Exception innerException)
			: base(innerException.Message, innerException)
		{
			this.errorID = errorID;
			this.Source = innerException.Source;
		}

		public uint ErrorID
		{
			get
			{
				return this.errorID;
			}
		}

		/// <summary>
		/// Tells whether the Source of exc already starts with a numeric error id and a pipe.
		/// </summary>
		public static bool CheckErrorIDExsists(Exception exc)
		{
			uint errorID;
			return ReadErrorID(exc, out errorID);
		}

		/// <summary>
		/// Throws exc itself when it is a CCustomException, else a CCustomException wrapping it with
		/// the error id from its Source (0 when there is none).
		/// </summary>
		public static void Rethrow(Exception exc)
		{
			if (exc is CCustomException)
			{
				throw exc;
			}
			uint errorID;
			ReadErrorID(exc, out errorID);
			throw new CCustomException(errorID, exc);
		}

		private static bool ReadErrorID(Exception exc, out uint errorID)
		{
			errorID = 0;
			string source = exc.Source;
			int pipeIndex = (source == null) ? -1 : source.IndexOf(PIPE);
			return pipeIndex > 0 && uint.TryParse(source.Substring(0, pipeIndex), out errorID);
		}
	}
}
