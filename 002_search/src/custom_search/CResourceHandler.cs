using System.Resources;

namespace resource_handler
{
	/// <summary>
	/// Reads the strings and images that ship with the library (CResourceHandler.resx).
	/// </summary>
	public class CResourceHandler
	{
		private ResourceManager resourceManager;

		public CResourceHandler()
		{
			this.resourceManager = new ResourceManager("custom_search.CResourceHandler",
				typeof(CResourceHandler).Assembly);
		}

		public string GetString(string name)
		{
			return this.resourceManager.GetString(name);
		}

		public object GetObject(string name)
		{
			return this.resourceManager.GetObject(name);
		}
	}
}
