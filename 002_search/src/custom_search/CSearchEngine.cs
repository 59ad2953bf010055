/*
 * Searches an XML string for SEARCH_XML elements whose text contains a given value, by building an
 * XPath query from the text. FindItem loads the document into one shared XmlDocument, then runs
 * the query, so each call replaces the previously loaded content.
 */
using System;
using System.IO;
using System.Xml;
using custom_exception;

namespace custom_search
{
	public class CSearchEngine
	{
		public const string REPLACE_CHAR = "%1";
		public const string DOUBLE_QUOTES = "\"";
		
		private const string SEARCH_TEXT_CASEINSENSE =
			"//SEARCH_XML[contains(.,\"" + REPLACE_CHAR + "\")]";
		private string searchVal;
		private XmlDocument xmlSearchDocument;

		private const string PIPE = "|";
		/// <summary>
		/// Holds the search text exactly as passed to the last FindItem call, before it is
		/// uppercased.
		/// </summary>
		public string SearchValue
		{
			get
			{
				return this.searchVal;
			}
		}
		public CSearchEngine()
		{
			this.searchVal = string.Empty;
			this.xmlSearchDocument = new XmlDocument();
			this.xmlSearchDocument.XmlResolver = null;
		}

		private void LoadXmlDoc(string xmlSearchContent)
		{
			try
			{				
				this.xmlSearchDocument.Load(new StringReader(xmlSearchContent));
			}
			catch(Exception exc)
			{
				// Prefixes the exception source with a numeric code and a pipe, for example
				// "1625|System.Xml".
				exc.Source = 1625u.ToString() + PIPE +
						exc.Source;
				CCustomException.Rethrow(exc);
			}
		}
		
		public XmlNodeList FindItem(string searchContentXml,string searchText)
		{
			XmlNodeList nodesFound = null;
			try
			{
				this.searchVal = searchText;

				LoadXmlDoc(searchContentXml);

				XmlNode rootNode =  this.xmlSearchDocument.DocumentElement;
				
				// The query matches the uppercased text, so an element's content must contain the
				// value in upper case. Empty text matches every SEARCH_XML element.
				searchText = searchText.ToUpper();
				searchText = searchText.ToUpper();

				int indexOfDblQuotes = searchText.IndexOf(CSearchEngine.DOUBLE_QUOTES);
				// A double quote would end the XPath string literal, so such text skips the query
				// and the method returns null.
				if(0 > indexOfDblQuotes)
				{
					string strSearch = "";
					strSearch = CSearchEngine.SEARCH_TEXT_CASEINSENSE.Replace(
						CSearchEngine.REPLACE_CHAR,searchText);
					if(String.Empty != strSearch)
					{
						nodesFound = rootNode.SelectNodes(strSearch); 
					}
				}
				
			}
			catch(CCustomException  objCCustomErr)
			{
				throw objCCustomErr;

			}
			catch(Exception exc)
			{
				CCustomException.Rethrow(exc);
			}

			return nodesFound;
		}

	}
}
