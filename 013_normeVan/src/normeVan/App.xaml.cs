using System.Windows;

namespace normeVan
{
	//-------------------------------------------------------------------
	// Classname: App
	//-------------------------------------------------------------------
	public partial class App : Application
	{
	}
}
