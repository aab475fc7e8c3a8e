/*
 * Enumerates four data source kinds; None is the zero default.
 */
namespace WelvoVia.Licensing.Enums
{
	public enum DataSourceTypes {None, Act, Mscrm, Standalone};
}
